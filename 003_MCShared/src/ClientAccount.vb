' Reads and writes one client's account, which is held in the cmoves ledger (columns invoices,
' payments, returned and discount) and in the clients table. An instance is bound to one client
' serial and to a connection string and database name captured at construction, and its instance
' methods default to that client. Most ledger writes go through the shared AddCMoveInTrans, which
' inserts one cmoves row on a caller-supplied open connection and transaction and returns the new
' serial. Paired writers then link their rows through the groupkey column. Statement reports
' compute a balance as sum(invoices-payments-returned-discount) over moves before the start date
' and append it as a starting-balance row. Shared helpers filter clients, add a new client through
' a stored procedure and test for duplicate phone, mobile, fax, tax and commercial numbers.
Imports System.Data.SqlClient
Imports System.Text
Imports MC_SharedTranslation
Imports SoftexEngine
Imports SoftexEngine.Softex_Library_Variables_and_Routines
''' <summary>
''' Each instance carries a client serial plus connection settings, and nothing else. Dispose only
''' sets a flag, so wrapping an instance in Using releases no database resource. Every query method
''' opens and closes its own connection, or uses the one passed in.
''' </summary>
Public Class ClientAccount
    Implements IDisposable

#Region "Properties"
    ''' <summary>
    ''' Client serial given to the constructor. AddKillDebtRecord and AddDiscountRecord write
    ''' nothing unless it is greater than 0. GetQuickInfo_NoExHandling falls back to it when called
    ''' with 0.
    ''' </summary>
    Private Serial As Integer = 0
    ''' <summary>
    ''' Captured once from SharedFunctions.GetConStr. Some methods use it, while others call
    ''' GetConStr again or ExposeDbCnString(1234) at call time, so a changed setting reaches only
    ''' the latter.
    ''' </summary>
    Private ConnStr As String = ""
    ''' <summary>
    ''' Used only when constructing Clients_DAO in GetQuickInfo_NoExHandling.
    ''' </summary>
    Private DBName As String
#End Region


    ''' <summary>
    ''' Does no database work and does not check that the client exists. A bad code shows up only
    ''' when a method runs a query.
    ''' </summary>
    Public Sub New(ClientCode As Integer)
        Me.Serial = ClientCode
        Me.ConnStr = SharedFunctions.GetConStr
        Me.DBName = StartupRoutines.DB.GetDBName
    End Sub

    ''' <summary>
    ''' Snapshot of one client's main fields. HasData is True only when the full constructor filled
    ''' it, so the empty object returned for a lookup mismatch can be told apart from a real record.
    ''' </summary>
    Public Class ObjClientInfo
        Public HasData As Boolean = False
        Public Name As String
        Public Address As String
        Public Serial As Integer
        Public Phone As String
        Public Person As String
        Public ClientCtype As Integer
        Public ManualCode As String
        Public Code As Integer
        Public City As Integer
        Public Area As Integer
        ''' <summary>
        ''' GetQuickInfo_NoExHandling fills this from the loaded item's Scode.
        ''' </summary>
        Public CreatedBY As Integer
        ''' <summary>
        ''' Kept as text. GetQuickInfo_NoExHandling fills it from the loaded item's Servernow.
        ''' </summary>
        Public CreatedOn As String
        Public Sub New()
        End Sub

        ''' <summary>
        ''' ManualUserCode_ is stored in ManualCode. Setting HasData to True here is what marks the
        ''' object as loaded.
        ''' </summary>
        Public Sub New(_Name_ As String, Address_ As String, Serial_ As Integer, phone_ As String, person_ As String, ClientCtype_ As Integer, ManualUserCode_ As String, Code_ As Integer, City_ As Integer, Area_ As Integer, CreatedBy_ As Integer, CreatedOn_ As String)
            Name = _Name_
            Address = Address_
            Serial = Serial_
            Phone = phone_
            Person = person_
            ManualCode = ManualUserCode_
            Code = Code_
            ClientCtype = ClientCtype_
            Area = Area_
            City = City_
            CreatedBY = CreatedBy_
            CreatedOn = CreatedOn_
            HasData = True
        End Sub
        ''' <summary>
        ''' Builds one "label: value" line per field, with labels taken from MC_Translation, and
        ''' returns Nothing when HasData is False. Lookups for city, area and type run without a
        ''' Try, so their failures reach the caller. For example, Serial 12 and Code 5 give two
        ''' lines like "&lt;Serial label&gt;: 12" and "&lt;Code label&gt;: 5". These are followed by
        ''' manual code, name, contact person, phone and address, each ending with
        ''' Environment.NewLine.
        ''' </summary>
        Public Function ToString_Details_NoExHandling() As String
            If HasData Then
                Dim stb As New StringBuilder("")
                With stb
                    .Append(MC_Translation.Fields_Common_use.Serial) _
                        .Append(": ") _
                        .Append(Serial) _
                        .Append(Environment.NewLine)

                    .Append(MC_Translation.Fields_Common_use.Code) _
                        .Append(": ") _
                        .Append(Code) _
                        .Append(Environment.NewLine)

                    .Append(MC_Translation.Clients_Fields.ManualCode) _
                        .Append(": ") _
                        .Append(ManualCode) _
                        .Append(Environment.NewLine)

                    .Append(MC_Translation.Clients_Fields.ClientName) _
                        .Append(": ") _
                        .Append(Name) _
                        .Append(Environment.NewLine)


                    .Append(MC_Translation.Fields_Common_use.ContactPerson) _
                        .Append(": ") _
                        .Append(Person) _
                        .Append(Environment.NewLine)

                    .Append(MC_Translation.Fields_Common_use.Phone) _
                        .Append(": ") _
                        .Append(Phone) _
                        .Append(Environment.NewLine)

                    .Append(MC_Translation.Fields_Common_use.Address) _
                        .Append(": ") _
                        .Append(Address) _
                        .Append(Environment.NewLine)

                    ' City, Area and ClientCtype hold serials in which 0 means not set, so their
                    ' lines are skipped. A nonzero serial is turned into text by reading the
                    ' "name" column of the table that OfflineStorageModule returns, with no
                    ' database query here.
                    If City <> 0 Then
                        .Append(MC_Translation.Clients_Fields.City) _
                            .Append(": ") _
                            .Append(SoftexEngine.Data_Handling_Modules.GetDataBySerial(City,
                                                                               OfflineStorageModule.GetcitiesTbl, "name")) _
                            .Append(Environment.NewLine)
                    End If

                    If Area <> 0 Then
                        .Append(MC_Translation.Clients_Fields.Area) _
                            .Append(": ") _
                            .Append(SoftexEngine.Data_Handling_Modules.GetDataBySerial(Area,
                                                                               OfflineStorageModule.GetAreasTbl, "name")) _
                            .Append(Environment.NewLine)
                    End If

                    If ClientCtype <> 0 Then
                        .Append(MC_Translation.Clients_Fields.ClientMainCtype) _
                            .Append(": ") _
                            .Append(SoftexEngine.Data_Handling_Modules.GetDataBySerial(ClientCtype,
                                                                               OfflineStorageModule.GetCtypesTbl, "name")) _
                            .Append(Environment.NewLine)
                    End If


                End With
                Return stb.ToString
            Else
                Return Nothing
            End If
        End Function
    End Class

#Region "Functions"
    ''' <summary>
    ''' Loads the client through Clients_DAO.LoadItem, passing True as its second argument. It wraps
    ''' the result in ObjClientInfo only when the returned serial equals the requested one.
    ''' Exceptions are rethrown, so callers must handle them.
    ''' </summary>
    Public Function GetQuickInfo_NoExHandling(Optional ClientSerial_ As Integer = 0) As ObjClientInfo
        ' 0 is the default argument and means "this instance's client".
        If ClientSerial_ = 0 Then ClientSerial_ = Serial
        Using Cls As New Clients_DAO(ConnStr, DBName)

            Try
                Dim StoredProcInfo = Cls.LoadItem(ClientSerial_, True)
                ' A result carrying any other serial is treated as no data and yields an object
                ' whose HasData is False.
                If StoredProcInfo.Serial = ClientSerial_ Then
                    Return New ObjClientInfo(StoredProcInfo.Name, StoredProcInfo.Address, StoredProcInfo.Serial, StoredProcInfo.Phone, StoredProcInfo.Person, StoredProcInfo.Ctype_, StoredProcInfo.ManualCode, StoredProcInfo.Code, StoredProcInfo.City, StoredProcInfo.Area, StoredProcInfo.Scode, StoredProcInfo.Servernow)
                Else
                    Return New ObjClientInfo()
                End If

            Catch ex As Exception
                Throw ex
            End Try


        End Using

    End Function
    ''' <summary>
    ''' Returns the ctypes name joined through clients.ctype. It returns "" when no row matches,
    ''' such as a client without a matching type, and Nothing after logging an error, so callers may
    ''' see either value for "no name".
    ''' </summary>
    Public Function GetCLientCtypeName(ClientSerial_ As Integer) As String
        Try
            ' The serial is an Integer concatenated into the SQL text, and the adapter opens and
            ' closes the connection itself during Fill.
            Using dt As New DataTable("d"), DA As New SqlDataAdapter("select ctypes.name from ctypes inner join clients on clients.ctype=ctypes.serial where clients.serial=" & ClientSerial_, SharedFunctions.GetConStr)
                DA.Fill(dt)
                If dt.Rows.Count > 0 Then
                    Return dt.Rows(0)(0)
                Else
                    Return ""
                End If
            End Using

        Catch ex As Exception
            LogError(ex.ToString & ":: @ MC_Shared.ClientAccount.GetCLientCtypeName")
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' Inserts a single cmoves row with movecode KillDebt and Amount in the discount column. That
    ''' lowers the balance invoices-payments-returned-discount by Amount; for example, a balance of
    ''' 400 with Amount 150 becomes 250. It runs without a transaction and returns False when Serial
    ''' is not positive or when the insert throws, after logging.
    ''' </summary>
    Public Function AddKillDebtRecord(MoveDate As Integer, Amount As Decimal, Document As Integer, MoveText As String, CC As Integer, Activity As Integer, Coin As Integer, CoinRate As Decimal) As Boolean
#Region "Connectivity"
        If Serial > 0 Then
            Using CN As New SqlConnection(StartupRoutines.DB.ExposeDbCnString(1234))
                Dim CM As New SqlCommand("insert into cmoves (movedate,client,discount,document,movetext,movecode,cc,activity,coin,coinrate) values (@movedate,@client,@discount,@document,@movetext,@movecode,@cc,@activity,@coin,@coinrate)", CN)
                With CM.Parameters
                    .AddWithValue("@movedate", MoveDate)
                    ' Amount is stored as given, and CoinRate only goes into its own column.
                    ' AddDiscountRecord, by contrast, multiplies the amount by the rate.
                    .AddWithValue("@discount", Amount)
                    .AddWithValue("@document", Document)
                    .AddWithValue("@client", Serial)
                    .AddWithValue("@movetext", MoveText)
                    .AddWithValue("@movecode", SystemEnums.EnumCmovesCodes.KillDebt)
                    .AddWithValue("@cc", CC)
                    .AddWithValue("@activity", Activity)
                    .AddWithValue("@coin", Coin)
                    .AddWithValue("@coinrate", CoinRate)
                End With
                Try
                    CN.Open()
                    CM.ExecuteNonQuery()
                    CN.Close()
                    Return True
                Catch ex As Exception
                    LogError(ex.ToString)
                    Return False
                End Try
            End Using
#End Region
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Writes a discount row through AddCMoveInTrans inside its own transaction, with DiscountType
    ''' used as the movecode. The discount column receives Amount * CoinRate; for example, Amount 50
    ''' at CoinRate 3 stores 150. Returns False without writing when Serial is not positive, and
    ''' returns False after logging on any error.
    ''' </summary>
    Public Function AddDiscountRecord(MoveDate As Integer, Amount As Decimal, Document As Integer, MoveText As String, DiscountType As Integer, CC As Integer, Activity As Integer, coin As Integer, CoinRate As Decimal) As Boolean
#Region "Connectivity"
        If Serial > 0 Then
            Using CN As New SqlConnection(StartupRoutines.DB.ExposeDbCnString(1234))
                Dim DBTrans As SqlTransaction = Nothing
                Try
                    CN.Open()
                    DBTrans = CN.BeginTransaction
                    ' Nothing passed for Integer and Decimal parameters becomes 0, so invoices,
                    ' payments, returned, safemove, sourcedoc and the other unused columns are
                    ' stored as 0. The final 0 is the adjustment value.
                    AddCMoveInTrans(Me.Serial, MoveDate, Document, Nothing, MoveText, Nothing, Nothing, Nothing, Amount * CoinRate, DiscountType, Nothing, Nothing, Nothing, Nothing, Nothing, coin, CoinRate, CN, DBTrans, CC, Activity, 0)
                    ' Commit runs only after the insert succeeded. If an exception occurs first,
                    ' the uncommitted transaction is rolled back when the Using block closes the
                    ' connection.
                    DBTrans.Commit()
                    CN.Close()
                    Return True
                Catch ex As Exception
                    LogError(ex.ToString)
                    Return False
                End Try
            End Using
#End Region
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Moves balance components between two documents of the same client, using two rows with the
    ''' InternalBalanceShif_Same_Client movecode. The From row carries negated values and the To row
    ''' the same values positive, so the client's total balance does not change. For example,
    ''' invoices 100 and payments 40 give nets of -60 and +60. GetAccountStatmentReport hides this
    ''' movecode unless ShowInternalAdjustments is True.
    ''' </summary>
    Public Function AddInternalBalanceShift(MoveDate As Integer, MoveText As String, invoices As Decimal, Payments As Decimal, Discount As Decimal, Returned As Decimal, FromDocument As Integer, FromSourceDocument As Integer, ToDocument As Integer, ToSourceDocument As Integer, _Coin As Integer, _CoinRate As Decimal) As Boolean
        Using CN As New SqlConnection(ConnStr)
            Dim DBTrans As SqlTransaction = Nothing
            Try
                CN.Open()
                DBTrans = CN.BeginTransaction
                ' If Serial is 0, AddCMoveInTrans throws here. The error is logged and False is
                ' returned with nothing committed.
                Dim SerialA = AddCMoveInTrans(Serial, MoveDate, FromDocument, Nothing, MoveText, invoices * -1, Payments * -1, Returned * -1, Discount * -1, SystemEnums.EnumCmovesCodes.InternalBalanceShif_Same_Client, Nothing, Nothing, FromSourceDocument, Nothing, Nothing, _Coin, _CoinRate, CN, DBTrans, 0, 0, 0)
                ' The To side takes the target source document, as the From side takes its own.
                Dim SerialB = AddCMoveInTrans(Serial, MoveDate, ToDocument, Nothing, MoveText, invoices, Payments, Returned, Discount, SystemEnums.EnumCmovesCodes.InternalBalanceShif_Same_Client, Nothing, Nothing, ToSourceDocument, Nothing, Nothing, _Coin, _CoinRate, CN, DBTrans, 0, 0, 0)
                ' Serials exist only after both inserts, so the link is set afterwards. Both rows
                ' get SerialA as groupkey, making the From row the key of the pair. For example,
                ' new serials 700 and 701 both end up with groupkey 700.
                UpdateGroupKeyBySerial(SerialA, SerialA, CN, DBTrans)
                UpdateGroupKeyBySerial(SerialB, SerialA, CN, DBTrans)


                ' Commits both inserts and both groupkey updates together, so a failure in any
                ' step leaves none of them stored.
                DBTrans.Commit()
                CN.Close()
                Return True

            Catch ex As Exception
                LogError(ex.ToString)
                Return False
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Sets cmoves.groupkey for one row on the caller's connection and transaction, which must
    ''' already be open. It does not open, commit or catch, so errors reach the caller's rollback
    ''' handling.
    ''' </summary>
    Public Sub UpdateGroupKeyBySerial(CmoveSerial As Integer, GroupKey As Integer, ByVal CN As SqlConnection, ByVal DBTrans As SqlTransaction)

        Dim Cmd As New SqlCommand("update cmoves set groupkey=@groupkey where serial=@serial", CN, DBTrans)
        With Cmd.Parameters
            .AddWithValue("@serial", CmoveSerial)
            .AddWithValue("@groupkey", GroupKey)
        End With
        Cmd.ExecuteNonQuery()
    End Sub
    ''' <summary>
    ''' Adds Paired credit and debit operations into two seperate clients
    ''' 
    ''' </summary>
    ''' <param name="FromClient">Reduced Client Serial</param>
    ''' <param name="ToClient">Increased Client Serial</param>
    ''' <param name="MoveDate">Move Date</param>
    ''' <param name="Movetext">Move Description</param>
    ''' <param name="Amount">Transfered Amount</param>
    ''' <param name="Coin">Coin Code</param>
    ''' <param name="CoinRate">Coin Rate</param>
    ''' <param name="SafeMove">Safe Move Serial</param>
    Public Sub TransferInvoiceInTrans(FromClient As Integer, ToClient As Integer, MoveDate As Integer, Movetext As String, Amount As Decimal, Coin As Integer, CoinRate As Decimal, Scode As Integer, SafeMove As Integer, DBtrans As SqlTransaction)
        ' Writes a payments row of -(Amount * CoinRate) for FromClient and +(Amount * CoinRate)
        ' for ToClient, both tagged with SafeMove and the CientTransfered movecode. With Amount 10
        ' and CoinRate 2, FromClient's balance rises by 20 and ToClient's falls by 20. Both rows
        ' go on DBtrans.Connection, and the caller commits or rolls back.
        AddCMoveInTrans(FromClient, MoveDate, Nothing, SafeMove, Movetext, Nothing, (Amount * CoinRate) * -1, Nothing, Nothing, SystemEnums.EnumCmovesCodes.CientTransfered, Nothing, Nothing, Nothing, Nothing, Nothing, Coin, CoinRate, DBtrans.Connection, DBtrans, 0, 0, 0)
        AddCMoveInTrans(ToClient, MoveDate, Nothing, SafeMove, Movetext, Nothing, Amount * CoinRate, Nothing, Nothing, SystemEnums.EnumCmovesCodes.CientTransfered, Nothing, Nothing, Nothing, Nothing, Nothing, Coin, CoinRate, DBtrans.Connection, DBtrans, 0, 0, 0)

    End Sub


    ''' <summary>
    ''' Adds a condition to "serial&lt;&gt;0" for each filter that is set, so every extra condition
    ''' can start with "and". Text filters are sent as parameters, and numeric filters are appended
    ''' as Integer literals, where 0 means no filter. The rows go into the caller's table, which is
    ''' also returned. On error the table is returned as it stands, after LogError and Connerror.
    ''' </summary>
    Public Function SearchClients(ByRef Tablex As DataTable, _Name As String, _Phone As String, _Address As String, _Branch As Integer, _City As Integer, _Area As Integer, _ClientType As Integer, _ManualCode As String, ShowClientsAvailableForAllBranches As Boolean) As DataTable
        Dim Sql As New StringBuilder("select serial,phone,fax,city,area,address from Clients where serial<>0")
        Dim HT As New Hashtable
        With Sql
            ' Each text argument is trimmed before testing, so Nothing would throw and callers
            ' must pass strings. The pattern keeps the untrimmed value, so " ab" searches for "%
            ' ab%".
            If _Name.Trim.Length > 0 Then
                HT.Add("@name", "%" & _Name & "%")
                .Append(" and name like @name")
            End If
            If _Phone.Trim.Length > 0 Then
                HT.Add("@phone", "%" & _Phone & "%")
                ' One phone value is matched against both the phone and the mobile columns.
                .Append(" and (Phone Like @phone or mobile like @phone)")
            End If
            If _ManualCode.Trim.Length > 0 Then
                ' Manual code is matched exactly, with no wildcards, unlike the other text
                ' filters.
                HT.Add("@manualcode", _ManualCode)
                .Append(" and manualcode=@manualcode")
            End If
            If _Address.Trim.Length > 0 Then
                HT.Add("@address", "%" & _Address & "%")
                .Append(" and address like @address")
            End If
            If _Branch <> 0 Then
                ' With the flag set, clients stored under branch -1 are included too. For example,
                ' _Branch 3 adds " and branch in(-1,3)", and otherwise it adds " and branch=3".
                If ShowClientsAvailableForAllBranches Then
                    .Append(" and branch in(-1,").Append(_Branch).Append(")")
                Else
                    .Append(" and branch=").Append(_Branch)
                End If
            End If
            If _City <> 0 Then .Append(" and city=").Append(_City)
            If _Area <> 0 Then .Append(" and area=").Append(_Area)
            If _ClientType <> 0 Then .Append(" and ctype=").Append(_ClientType)
            .Append(" order by name")

        End With
        Using CN As New SqlConnection(ConnStr), CM As New SqlCommand(Sql.ToString, CN)
            With CM
                Sql = Nothing
                If HT.Count > 0 Then
                    ' Parameters are named, so the Hashtable's unordered enumeration does not
                    ' matter.
                    For Each ParamEntry As DictionaryEntry In HT
                        .Parameters.AddWithValue(ParamEntry.Key, ParamEntry.Value)
                    Next
                    HT.Clear()
                End If
                HT = Nothing
            End With
            Using DA As New SqlDataAdapter(CM)
                Try
                    ' Fill adds rows to whatever Tablex already holds, so a reused table mixes old
                    ' and new results unless the caller clears it.
                    DA.Fill(Tablex)
                Catch ex As Exception
                    LogError(ex.ToString)
                    Connerror("")
                End Try
            End Using
        End Using
        Return Tablex
    End Function
    ''' <summary>
    ''' This function is used by BaseClientReport and Reporting.ClientStatment sub reports, and The Accounts Reconsiliation screens
    ''' </summary>
    ''' <param name="ShowInternalAdjustments">
    ''' Internal Adjustments are cmovse records which changes the balance of two clients, but equals zero when viewing balance of each separately. If true : all internal adjustments involves selected client will be included.  
    ''' </param>
    Public Function GetAccountStatmentReport(FromDate As Integer, ToDate As Integer, Optional ShowInternalAdjustments As Boolean = False, Optional ShowDocument As Boolean = False, Optional ShowDocumentRemarks As Boolean = False, Optional SpecificCoinCode_ As Integer = 0) As DataTable


        ' Runs two queries on one command. The first is a scalar for the balance before FromDate.
        ' The second fills the moves from FromDate to ToDate inclusive, and a nonzero opening
        ' balance is then added as one more row. Exceptions go to SharedFunctions.ThrowError.
        Dim dt As New DataTable("d")
        Using CN As New SqlConnection(SharedFunctions.GetConStr)
            Try
                ' Moves strictly before FromDate are summed as
                ' invoices-payments-returned-discount, and isnull turns "no rows" into 0. For
                ' example, an earlier invoice of 500 and a payment of 200 give 300. The coin
                ' filter is added only when SpecificCoinCode_ is nonzero.
                Using CM As New SqlCommand("select isnull(sum(invoices-payments-returned-discount),0) from cmoves where client=@client and movedate<@startx" & IIf(SpecificCoinCode_ = 0, "", " and coin=@coincode"), CN)
                    ' The command object is reused, so this 240-second timeout also covers the
                    ' statement query filled below.
                    CM.CommandTimeout = 240
                    With CM.Parameters
                        .AddWithValue("@client", Serial)
                        .AddWithValue("@startx", FromDate)
                        If SpecificCoinCode_ <> 0 Then
                            .AddWithValue("@coincode", SpecificCoinCode_)
                        End If
                    End With
                    ' The connection is closed again because the data adapter opens and closes it
                    ' itself during Fill.
                    CN.Open()
                    Dim PrevBalance As Decimal = CM.ExecuteScalar
                    CN.Close()
                    ' Reuses @client and @startx from the scalar query, and BETWEEN includes both
                    ' end dates. Optional columns are document, DocRemarks (from
                    ' documents.remarks, or '' when document is 0 or the remark is null) and coin
                    ' with coinrate.
                    CM.CommandText = "Select movedate,movetext,invoices,returned,payments,discount" & IIf(ShowDocument, ",document", "") & IIf(ShowDocumentRemarks, ",isnull(CASE cmoves.document when 0 then '' else (select remarks from documents where documents.serial=cmoves.document) end,'') as DocRemarks", "") & IIf(SpecificCoinCode_ = 0, "", ",coin,coinrate") & " from cmoves where client=@client and movedate between @Startx and @Endx"
                    With CM.Parameters
                        .AddWithValue("@endx", ToDate)


                        If SpecificCoinCode_ <> 0 Then
                            ' The coin value is added again under the name @coin for this text,
                            ' because @coincode from the scalar query is not referenced here.
                            CM.CommandText += " and coin=@coin"
                            CM.Parameters.AddWithValue("@coin", SpecificCoinCode_)
                        End If
                        If Not ShowInternalAdjustments Then
                            CM.CommandText += " and movecode<>@internaladjustment" ' This to exclude Internal Ajustments between two Same client
                            .AddWithValue("@internaladjustment", SystemEnums.EnumCmovesCodes.InternalBalanceShif_Same_Client)
                        End If
                    End With
                    ' Serial breaks ties between moves on the same date, so they keep their
                    ' insertion order.
                    CM.CommandText += " order by movedate,serial"
                    Using DA As New SqlDataAdapter(CM)
                        DA.Fill(dt)
                    End Using
                    ' Non-blank remarks are joined onto movetext after a line break, and the
                    ' DocRemarks column itself stays in the table.
                    If ShowDocumentRemarks Then
                        For Each RR As DataRow In dt.Rows
                            If Not IsDBNull(RR("DocRemarks")) AndAlso RR("docremarks").ToString.Trim.Length > 0 Then
                                RR("movetext") &= Environment.NewLine & RR("DocRemarks")
                            End If
                        Next
                    End If


                    ' The row is added after Fill, so it is the last row despite the ORDER BY. Its
                    ' movedate is left empty. A positive or negative balance goes into invoices,
                    ' so -150 shows as invoices -150, and the row's net equals PrevBalance.
                    If PrevBalance <> 0 Then
                        Dim NR As DataRow = dt.NewRow
                        With NR
                            .Item("invoices") = PrevBalance
                            .Item("movetext") = MC_Translation.AccountingTerms.StartingBalance
                            .Item("payments") = 0
                            .Item("returned") = 0
                            .Item("discount") = 0
                        End With
                        dt.Rows.Add(NR)
                    End If


                End Using

            Catch ex As Exception
                SharedFunctions.ThrowError(ex.ToString)
            End Try
        End Using

        Return dt
    End Function

    ''' <summary>
    ''' Builds a statement for one coin, with every amount converted from stored value to coin units
    ''' by dividing by that row's coinrate. The opening balance is expressed in the coin through an
    ''' average rate. Errors are only logged, so whatever rows were filled by then are still
    ''' returned.
    ''' </summary>
    Public Function GetAccountCoinStatmentReport(FromDate As Integer, ToDate As Integer, ShowDocument As Boolean, Coin As Integer) As DataTable
        Dim dt As New DataTable("d")
        Using CN As New SqlConnection(SharedFunctions.GetConStr)
            Try
                ' prevbalance_coin sums each earlier row's net divided by its own rate, and
                ' prevbalance sums the nets as stored. Both are restricted to @coin and to dates
                ' before @startx.
                Using CM As New SqlCommand("select isnull(sum((invoices-payments-returned-discount)/coinrate),0) as prevbalance_coin,isnull(sum(invoices-payments-returned-discount),0) as prevbalance from cmoves where client=@client and movedate<@startx and coin=@coin", CN)
                    CM.CommandTimeout = 240
                    With CM.Parameters
                        .AddWithValue("@client", Serial)
                        .AddWithValue("@startx", FromDate)
                        .AddWithValue("@coin", Coin)
                    End With
                    CN.Open()
                    Dim Rdr As SqlDataReader = CM.ExecuteReader
                    Dim PrevBalance, PrevBalanceCoinRate, CoinRate As Decimal
                    If Rdr.Read Then
                        PrevBalance = Rdr("prevbalance")
                        PrevBalanceCoinRate = Rdr("prevbalance_coin")
                        If PrevBalanceCoinRate <> 0 Then
                            ' The average rate is the stored total divided by the coin total. For
                            ' example, earlier nets of 300 at rate 3 (100 coin) and 200 at rate 4
                            ' (50 coin) give 500 / 150 ≈ 3.3333. When the coin total is 0,
                            ' CoinRate stays 0.
                            CoinRate = PrevBalance / PrevBalanceCoinRate
                        End If
                        '28-3-2013 Here it sets the coin rate of the starting balance to cmove rec to equal average  value of coin
                    End If
                    Rdr.Close() : Rdr = Nothing
                    CN.Close()
                    ' @client, @startx and @coin are reused from the balance query, and only @endx
                    ' is added. coinrate is always selected because the loop below needs it.
                    CM.CommandText = "Select movedate,movetext,invoices,returned,payments,discount" & IIf(ShowDocument, ",document", "") & ",coinrate from cmoves where client=@client and movedate between @Startx and @Endx and coin=@coin order by movedate,serial"
                    CM.Parameters.AddWithValue("@endx", ToDate)
                    Using DA As New SqlDataAdapter(CM)
                        DA.Fill(dt)
                    End Using
                    For Each RR As DataRow In dt.Rows
                        ' Each nonzero amount is divided by its row's rate; for example, invoices
                        ' 350 at coinrate 3.5 become 100. Zero values are skipped, and the
                        ' coinrate column keeps the rate so callers can convert back.
                        If RR.Item("invoices") <> 0 Then RR.Item("invoices") /= RR.Item("coinrate")
                        If RR.Item("returned") <> 0 Then RR.Item("returned") /= RR.Item("coinrate")
                        If RR.Item("payments") <> 0 Then RR.Item("payments") /= RR.Item("coinrate")
                        If RR.Item("discount") <> 0 Then RR.Item("discount") /= RR.Item("coinrate")
                    Next


                    ' The opening-balance row is appended after the ordered rows, so it is the
                    ' last row in the table. Its movedate and document stay empty. With no
                    ' average rate (the coin total is 0) there is no opening balance in the coin.
                    If CoinRate <> 0 Then
                        Dim NR As DataRow = dt.NewRow
                        With NR
                            ' Dividing by the average rate gives back the coin total from the
                            ' balance query. In the example, 500 / 3.3333 ≈ 150.
                            .Item("invoices") = PrevBalance / CoinRate
                            .Item("coinrate") = CoinRate
                            .Item("movetext") = MC_Translation.AccountingTerms.StartingBalance
                            .Item("payments") = 0
                            .Item("returned") = 0
                            .Item("discount") = 0
                        End With
                        dt.Rows.Add(NR)
                    End If


                End Using
            Catch ex As Exception
                LogError(ex.ToString)
            End Try
        End Using
        ' Marks the converted and added rows as unchanged, so the table shows no pending edits to
        ' anything that inspects its row state.
        dt.AcceptChanges()
        Return dt
    End Function

#Region "Shared Functions"
    ''' <summary>
    ''' Returns full clients rows that match the enabled filters, with every value appended as a
    ''' numeric literal. Class, area and salesman filters can reach down a tree: a row matches when
    ''' its treecode starts with the chosen node's treecode, so "01" matches "01" and "0105".
    ''' Returns Nothing after ThrowError on failure.
    ''' </summary>
    Public Shared Function GetFullTable(ClientSerial_ As Integer, StatusFilter_ As SystemEnums.EnumStatus, ClientClass_ As OptionalParameters.OptionalInteger, City_ As OptionalParameters.OptionalInteger, Area_ As OptionalParameters.OptionalInteger, SalesMan_ As OptionalParameters.OptionalInteger, Branch_ As OptionalParameters.OptionalInteger, ShowAllSalesManSubAccounts_ As Boolean) As DataTable
        Using CN As New SqlConnection(SharedFunctions.GetConStr)
            Try
                Dim SQL As New StringBuilder("Select * from clients where 1=1")
                With SQL
                    If ClientSerial_ <> 0 Then .Append(" and serial=").Append(ClientSerial_)
                    ' EnumStatus.ShowAll turns the status filter off, and any other value is
                    ' matched exactly.
                    If StatusFilter_ <> SystemEnums.EnumStatus.ShowAll Then .Append(" and status=").Append(StatusFilter_)
                    If ClientClass_.Enabled Then
                        .Append(" and (")
                        ' The class filter keeps a client whose own ctype lies under the chosen
                        ' type. The "or" branch below also keeps a client that
                        ' View_ClientsRelatedCtypes lists under a related type in that subtree.
                        .Append("(clients.ctype in (Select serial from ctypes where treecode like (select treecode from ctypes where serial=").Append(ClientClass_.Value).Append(") + '%'))")
                        .Append(" or ")
                        .Append("(")
                        .Append("clients.serial in (")
                        .Append("select client from View_ClientsRelatedCtypes v where v.treecode like (select treecode from ctypes where serial=").Append(ClientClass_.Value).Append(") + '%'")
                        .Append(")")
                        .Append(")")
                        .Append(")")
                    End If
                    If City_.Enabled Then .Append(" and city=").Append(City_.Value)
                    If Area_.Enabled Then .Append(" and area in (Select serial from areas where treecode like (select treecode from areas where serial=").Append(Area_.Value).Append(") + '%')")
                    If SalesMan_.Enabled Then
                        If ShowAllSalesManSubAccounts_ Then
                            ' With ShowAllSalesManSubAccounts_, salesmen under the chosen one in
                            ' the salesmen tree are included; otherwise only the exact serial
                            ' matches.
                            .Append(" and salesman in (Select serial from salesmen where treecode like (select treecode from salesmen where serial=").Append(SalesMan_.Value).Append(") + '%')")
                        Else
                            .Append(" and salesman=").Append(SalesMan_.Value)
                        End If
                    End If
                    ' An explicit branch overrides the user's branch. Without one, a user with a
                    ' nonzero UserBranchCode sees that branch plus branch -1, and a user with code
                    ' 0 sees all branches.
                    If Branch_.Enabled Then
                        .Append(" and branch=").Append(Branch_.Value)
                    ElseIf StartupRoutines.UserBranchCode <> 0 Then
                        .Append(" and branch in (-1,").Append(StartupRoutines.UserBranchCode).Append(")")
                    End If
                End With
                Dim dt As New DataTable("d")
                Using DA As New SqlDataAdapter(SQL.ToString, CN)
                    DA.Fill(dt)
                End Using
                SQL.Length = 0
                Return dt
            Catch ex As Exception
                SharedFunctions.ThrowError(ex.ToString & " :: @@ MC_Shared.ClientAccount.GetFullTable")
                Return Nothing
            End Try
        End Using
    End Function


    ''' <summary>
    ''' Sets cc and activity on one cmoves row without a transaction. True means the statement ran;
    ''' the affected row count is not checked, so a serial that matches no row still returns True.
    ''' Errors are logged and return False.
    ''' </summary>
    Public Shared Function UpdateCCandActivityofCmoveRecord(CmoveSerial As Integer, CC As Integer, Activity As Integer) As Boolean
        Using CN As New SqlConnection(StartupRoutines.DB.ExposeDbCnString(1234))
            Try
                Using CM As New SqlCommand("update cmoves set cc=@cc,activity=@activity where serial=@serial", CN)
                    With CM.Parameters
                        .AddWithValue("@cc", CC)
                        .AddWithValue("@activity", Activity)
                        .AddWithValue("@serial", CmoveSerial)
                    End With
                    CN.Open()
                    CM.ExecuteNonQuery()
                    CN.Close()
                    Return True
                End Using
            Catch ex As Exception
                LogError(ex.ToString)
                Return False
            End Try
        End Using
    End Function
    'Adds a record in CmovesTable within a transaction for integrity you should Use DBTransaction Initialization Before you call this function
    Public Shared Function AddCMoveInTrans(ByVal Client As Integer, ByVal MoveDate As Integer, ByVal Document As Integer, ByVal safemove As Integer, ByVal MoveText As String, ByVal invoices As Decimal, ByVal payments As Decimal, ByVal returned As Decimal, ByVal discount As Decimal, movecode As SystemEnums.EnumCmovesCodes, guard As Integer, bankmove As Integer, sourcedoc As Integer, recno As Integer, groupkey As Integer, coin As Integer, CoinRate As Decimal, ByRef CN As SqlConnection, ByRef DBTrans As SqlTransaction, CC As Integer, Activity As Integer, adjustment As Integer) As Integer
        ' Rejects client 0 before any database work, so callers inside a transaction can roll back
        ' without a partial insert.
        If Client = 0 Then Throw New Exception("Logical Error at MC_Shared.ClientAccount.AddCMoveInTrans , Client Passed from Referring Code = 0 , Client cannot be Equal Zero")

        ' select @@identity, run in the same batch, returns the identity value last generated in
        ' this session, which is what ExecuteScalar reads.
        Using CM As New SqlCommand("insert into cmoves (client,movedate,document,safemove,movetext,invoices,payments,returned,discount,movecode,guard,bankmove,sourcedoc,recno,groupkey,coin,coinrate,cc,activity,scode,adjustment) values (@client,@movedate,@document,@safemove,@movetext,@invoices,@payments,@returned,@discount,@movecode,@guard,@bankmove,@sourcedoc,@recno,@groupkey,@coin,@coinrate,@cc,@activity,@scode,@adjustment);select @@identity", CN, DBTrans)
            With CM.Parameters
                .AddWithValue("@client", Client)
                .AddWithValue("@movedate", MoveDate)
                .AddWithValue("@document", Document)
                .AddWithValue("@safemove", safemove)
                .AddWithValue("@movetext", MoveText)
                .AddWithValue("@invoices", invoices)
                .AddWithValue("@payments", payments)
                .AddWithValue("@returned", returned)
                .AddWithValue("@discount", discount)
                .AddWithValue("@movecode", movecode)
                .AddWithValue("@guard", guard)
                .AddWithValue("@bankmove", bankmove)
                .AddWithValue("@sourcedoc", sourcedoc)
                .AddWithValue("@recno", recno)
                .AddWithValue("@groupkey", groupkey)
                .AddWithValue("@coin", coin)
                .AddWithValue("@coinrate", CoinRate)
                .AddWithValue("@cc", CC)
                .AddWithValue("@activity", Activity)
                .AddWithValue("@scode", StartupRoutines.Scode)
                .AddWithValue("@adjustment", adjustment)
            End With
            ' ExecuteScalar returns the identity as a numeric value, which is converted to Integer
            ' when assigned.
            Dim res As Integer = CM.ExecuteScalar 'this will return the serial of the new cmoves record
            Return res
        End Using
    End Function
    ''' <summary>
    ''' Returns cmoves rows as ObjCmoveRecord objects, filtered by whichever optional arguments are
    ''' enabled. Any failure, including a column value that cannot convert to the constructor's
    ''' types, is logged and returns Nothing instead of a partial list.
    ''' </summary>
    Public Function GetCmovesDataObjectsList(serial As OptionalParameters.OptionalInteger, Movedate As DataStructures.ObjRangeFilter, Client As OptionalParameters.OptionalInteger, Document As OptionalParameters.OptionalInteger, Safemove As OptionalParameters.OptionalInteger, BankMove As OptionalParameters.OptionalInteger) As List(Of ObjCmoveRecord)
        Using CN As New SqlConnection(ConnStr)
            Try
                ' Without a serial filter, "serial<>0" is the base condition, so each later clause
                ' can begin with "and". Movedate uses BETWEEN, so both ends are included.
                Using CM As New SqlCommand("select * from cmoves where" & IIf(serial.Enabled, " serial=@serial", " serial<>0") & IIf(Movedate.Enabled, " and movedate between @startx and @endx", "") & IIf(Client.Enabled, " and client=@client", "") & IIf(Document.Enabled, " and document=@document", "") & IIf(Safemove.Enabled, " and safemove=@safemove", "") & IIf(BankMove.Enabled, " and bankmove=@bankmove", ""), CN)
                    With CM.Parameters
                        If serial.Enabled Then .AddWithValue("@serial", serial.Value)
                        If Movedate.Enabled Then
                            .AddWithValue("@startx", Movedate.FromValue)
                            .AddWithValue("@endx", Movedate.ToValue)
                        End If
                        If Client.Enabled Then .AddWithValue("@client", Client.Value)
                        If Document.Enabled Then .AddWithValue("@document", Document.Value)
                        If Safemove.Enabled Then .AddWithValue("@safemove", Safemove.Value)
                        If BankMove.Enabled Then .AddWithValue("@bankmove", BankMove.Value)
                    End With
                    Using DA As New SqlDataAdapter(CM)
                        Using DT As New DataTable
                            DA.Fill(DT)
                            Dim CmovesDataObjList As New List(Of ObjCmoveRecord)
                            For Each RR As DataRow In DT.Rows
                                With RR
                                    ' Arguments follow the constructor's order, in which discount
                                    ' comes before returned. This differs from the order of the
                                    ' cmoves insert.
                                    CmovesDataObjList.Add(New ObjCmoveRecord(.Item("serial"), .Item("movedate"), .Item("client"), .Item("document"), .Item("safemove"), .Item("movetext"), .Item("invoices"), .Item("payments"), .Item("discount"), .Item("returned"), .Item("movecode"), .Item("guard"), .Item("bankmove"), .Item("sourcedoc"), .Item("recno"), .Item("groupkey"), .Item("coin"), .Item("coinrate"), .Item("cc"), .Item("activity"), .Item("adjustment")))
                                End With
                            Next
                            Return CmovesDataObjList
                        End Using
                    End Using
                End Using
            Catch ex As Exception
                LogError(ex.ToString & " :: @ MC_Shared.ClientAccount.GetCmovesDataObjectsList")
                Return Nothing
            End Try
        End Using
    End Function

#End Region

    ''' <summary>
    ''' One cmoves row in memory. HasData is True only through the full constructor, and the empty
    ''' constructor leaves it False.
    ''' </summary>
    Public Class ObjCmoveRecord

        Public HasData As Boolean
        Public Serial As Integer
        Public MoveDate As Integer
        Public Client As Integer
        Public Document As Integer
        Public SafeMove As Integer
        Public MoveText As String
        Public Invoices As Decimal
        Public Payments As Decimal
        Public Discount As Decimal
        Public Returned As Decimal
        Public MoveCode As SystemEnums.EnumCmovesCodes
        Public Guard As Integer
        Public BankMove As Integer
        Public SourceDoc As Integer
        Public RecNo As Integer
        Public GroupKey As Integer
        ''' <summary>
        ''' These defaults apply only to the empty constructor, because the full constructor
        ''' overwrites both fields.
        ''' </summary>
        Public Coin As Integer = 0
        Public CoinRate As Decimal = 1
        Public CC As Integer
        Public Activity As Integer
        Public Adjustment As Integer

        Public Sub New(Serial_ As Integer, Movedate_ As Integer, Client_ As Integer, Document_ As Integer, Safemove_ As Integer, Movetext_ As String, Invoices_ As Decimal, Payments_ As Decimal, Discount_ As Decimal, Returned_ As Decimal, MoveCode_ As SystemEnums.EnumCmovesCodes, Guard_ As Integer, BankMove_ As Integer, SourceDoc_ As Integer, RecNo_ As Integer, GroupKey_ As Integer, Coin_ As Integer, CoinRate_ As Decimal, CC_ As Integer, Activity_ As Integer, Adjustment_ As Integer)
            Serial = Serial_
            MoveDate = Movedate_
            Client = Client_
            Document = Document_
            SafeMove = Safemove_
            MoveText = Movetext_
            Invoices = Invoices_
            Payments = Payments_
            Discount = Discount_
            Returned = Returned_
            MoveCode = MoveCode_
            Guard = Guard_
            BankMove = BankMove_
            SourceDoc = SourceDoc_
            RecNo = RecNo_
            GroupKey = GroupKey_
            Coin = Coin_
            CoinRate = CoinRate_
            CC = CC_
            Activity = Activity_
            Adjustment = Adjustment_
            HasData = True
        End Sub

        Public Sub New()
            HasData = False
        End Sub
    End Class
    ''' <summary>
    ''' Lists cmoves rows whose payments plus discount is nonzero, left-joined to documents for
    ''' code, doctype and serial. Filters are added only for nonzero voucher keys, appended as
    ''' literals, so with all four at 0 every such row is returned. Errors are logged and return
    ''' Nothing.
    ''' </summary>
    Public Shared Function Get_CmovesPaymentDetails_OnSalesDocuments_ForSpecific_Trans_Voucher_DataTable(DBConStr As String, SafeMove_ As Integer, BankMove_ As Integer, Adjustment_ As Integer, Guard_ As Integer) As DataTable
        Using cmd As New SqlDataAdapter("select cmoves.payments,cmoves.discount,documents.code,documents.doctype,documents.serial,cmoves.coin,cmoves.coinrate from cmoves left join documents on documents.serial=cmoves.document where (cmoves.payments+cmoves.discount)<>0", DBConStr)
            With cmd.SelectCommand
                If SafeMove_ <> 0 Then .CommandText += " and cmoves.safemove=" & SafeMove_
                If BankMove_ <> 0 Then .CommandText += " and cmoves.bankmove=" & BankMove_
                If Guard_ <> 0 Then .CommandText += " and cmoves.guard=" & Guard_
                If Adjustment_ <> 0 Then .CommandText += " and cmoves.adjustment=" & Adjustment_
            End With
            Try
                Dim tblx As New DataTable("d")
                cmd.Fill(tblx)
                With tblx
                    ' Added after Fill, so every row gets a docname. The left join yields a DBNull
                    ' doctype when no document matches, and that row gets the not-specified
                    ' keyword.
                    .Columns.Add("docname", GetType(String))
                    For Each RR As DataRow In .Rows
                        If Not IsDBNull(RR.Item("doctype")) Then
                            RR.Item("docname") = SharedFunctions.GetDocname(RR.Item("doctype"), True)
                        Else
                            RR.Item("docname") = MC_Translation.Keyword_Not_Specified
                        End If
                    Next
                    ' Clears the Added/Modified state that filling docname created, so the table
                    ' reads as unchanged.
                    tblx.AcceptChanges()
                End With
                Return tblx
            Catch ex As Exception
                LogError(ex.ToString & " :: @ClientAccount.Get_CmovesPaymentDetails_OnSalesDocuments_ForSpecific_Trans_Voucher_DataTable")
                Return Nothing
            End Try
        End Using
    End Function

    Public Shared Function AddNewClientInTrans(_Name As String, _Phone As String, _Fax As String, _Mobile As String, _Address As String, _ContactPerson As String, _City As Integer, _Area As Integer, _Ctype As Integer, _Branch As Integer, _SalesMan As Integer, _PaymentType As SystemEnums.EnumClientPaymentType, _FreeDays As Integer, _CreditLimit As Decimal, _StartBalance As OptionalParameters.OptionalDecimal, _StartBalanceDate As OptionalParameters.OptionalInteger, _CoinCode As Integer, _CoinRate As Decimal, _Status As SystemEnums.EnumStatus, ByRef _DBTrans As SqlTransaction, _TaxesNo As String, _CommercialNo As String, _Email As String, _AccountingCode As Integer, _Scode As Integer, _ManualCode As String) As Integer
        Using CM As SqlCommand = StartupRoutines.DB.GetCommand("addclient", _DBTrans.Connection, _DBTrans, True, True, True, True)
            With CM.Parameters
                .AddWithValue("@name", _Name)
                .AddWithValue("@phone", _Phone)
                .AddWithValue("@fax", _Fax)
                .AddWithValue("@mobile", _Mobile)
                ' Only address and contact person are trimmed; the other text values are sent as
                ' given.
                .AddWithValue("@address", _Address.Trim)
                .AddWithValue("@person", _ContactPerson.Trim)
                .AddWithValue("@status", _Status)
                .AddWithValue("@city", _City)
                .AddWithValue("@area", _Area)
                .AddWithValue("@ctype", _Ctype)
                .AddWithValue("@branch", _Branch)
                .AddWithValue("@salesman", _SalesMan)
                ' Payment type, free days and credit limit are sent only for credit clients. For
                ' other payment types these parameters are left off the command.
                If _PaymentType = SystemEnums.EnumClientPaymentType.Credit_Payment Then
                    .AddWithValue("@paymenttype", SystemEnums.EnumClientPaymentType.Credit_Payment)
                    .AddWithValue("@freedays", _FreeDays)
                    .AddWithValue("@climit", _CreditLimit)
                End If
                .AddWithValue("@taxesno", _TaxesNo)
                .AddWithValue("@commercialno", _CommercialNo)
                .AddWithValue("@email", _Email)
                .AddWithValue("@code", _AccountingCode)
                .AddWithValue("@scode", _Scode)
                .AddWithValue("@manualcode", _ManualCode)
            End With


            CM.ExecuteNonQuery()
            Dim newC As Integer = CM.Parameters("@newcode").Value

            Dim res As Integer = newC


            ' A disabled or zero starting balance adds no move. A negative value is stored as
            ' negative invoices, which lowers the balance.
            If _StartBalance.Enabled AndAlso _StartBalance.Value <> 0 Then
                ' The balance is stored in invoices as given, not multiplied by _CoinRate, and the
                ' move text is a fixed string. If a client serial of 0 came back, AddCMoveInTrans
                ' would throw and the caller's transaction should be rolled back.
                AddCMoveInTrans(newC, _StartBalanceDate.Value, Nothing, Nothing, "رصيد أول المدة", _StartBalance.Value, Nothing, Nothing, Nothing, SystemEnums.EnumCmovesCodes.StartingBalance, Nothing, Nothing, Nothing, Nothing, Nothing, _CoinCode, _CoinRate, _DBTrans.Connection, _DBTrans, 0, 0, 0)

            End If
            Return res
        End Using
    End Function
    ''' <summary>
    ''' Runs one query with four scalar subqueries over the client's documents. Each null result
    ''' leaves the matching POSInfo field at its default. Returns Nothing after logging any error.
    ''' </summary>
    Public Shared Function GetPOSQuickInfo(Client As Integer) As POSInfo
        Dim X As New POSInfo
        ' Only inner-sales documents of this client with a nonzero pos are counted. First and last
        ' dates, and the last amount, follow document serial order, not movedate. Each amount is net: amount + additions
        ' + salestaxes - discount.
        Using cn As New SqlConnection(StartupRoutines.DB.ExposeDbCnString(1234)), CM As New SqlCommand("select (select top 1 movedate from Documents where doctype=@doctype and sidecode=@sidecode and pos<>0 order by serial)as FirstMoveDate , (select top 1 movedate from documents where sidecode=@sidecode and doctype=@doctype and pos<>0 order by serial desc) as LastMoveDate, (select SUM (amount + additions + salestaxes - discount) from documents where sidecode=@sidecode and doctype=@doctype and pos<>0) as TotalAmount,(select top 1 (amount + additions + salestaxes - discount) from documents where sidecode=@sidecode and doctype=@doctype and pos<>0 order by serial desc)as LastAmount", cn)
            With CM.Parameters
                .AddWithValue("@sidecode", Client)
                .AddWithValue("@doctype", SystemEnums.EnumDocTypes.Inner_Sales)
            End With
            Try
                cn.Open()
                Dim rdr As SqlDataReader = CM.ExecuteReader
                ' The query always returns exactly one row, so the null checks are what separate a
                ' client with no matching documents.
                If rdr.Read Then
                    If Not IsDBNull(rdr("FirstMoveDate")) Then
                        X.FirstSalesMoveDate = rdr("FirstMoveDate")
                    End If
                    If Not IsDBNull(rdr("LastMoveDate")) Then
                        X.LastSalesMoveDate = rdr("LastMoveDate")
                    End If
                    If Not IsDBNull(rdr("TotalAmount")) Then
                        X.TotalSalesAmount = rdr("TotalAmount")
                    End If
                    If Not IsDBNull(rdr("LastAmount")) Then
                        X.LastAmount = rdr("LastAmount")
                    End If
                End If
                rdr.Close() : rdr = Nothing
                cn.Close()
            Catch ex As Exception
                LogError(ex.ToString)
                Return Nothing
            End Try
        End Using
        Return X
    End Function
    ''' <summary>
    ''' The dates are Object so they can stay Nothing when the client has no matching documents. The
    ''' amounts stay 0 in that case.
    ''' </summary>
    Public Class POSInfo
        Public FirstSalesMoveDate As Object = Nothing
        Public LastSalesMoveDate As Object = Nothing
        Public TotalSalesAmount As Decimal
        Public LastAmount As Decimal
    End Class


    ''' <summary>
    ''' Holds one invoice's document serial and the tax discount applied to it.
    ''' </summary>
    Structure TaxesPaymenRecord
        Public DocSerial As Integer
        Public DiscountAmount As Decimal
    End Structure

    Public Function AddNewClientsTaxesDiscountRecords(MoveDate As Integer, Client As Integer, RecNo As Integer, MoveText As String, Invoices As List(Of TaxesPaymenRecord), DirectDiscountAmount As Decimal) As Boolean

        Using CN As New SqlConnection(ConnStr)
            Dim DBTrans As SqlTransaction = Nothing
            Try
                CN.Open()
                DBTrans = CN.BeginTransaction
                ' Assigning Nothing to an Integer gives 0, which marks "no group key yet".
                Dim GrpKey As Integer = Nothing
                For Each TaxesToDiscountRecord As TaxesPaymenRecord In Invoices
                    Dim Cmd As SqlCommand = StartupRoutines.DB.GetCommand("addcmove", CN, DBTrans, True, True, True, True)
                    With Cmd.Parameters
                        .AddWithValue("@movedate", MoveDate)
                        .AddWithValue("@client", Client)
                        .AddWithValue("@movetext", MoveText)
                        ' The invoice's serial fills both sourcedoc and document.
                        .AddWithValue("@discount", TaxesToDiscountRecord.DiscountAmount)
                        .AddWithValue("@sourcedoc", TaxesToDiscountRecord.DocSerial)
                        .AddWithValue("@document", TaxesToDiscountRecord.DocSerial)
                        .AddWithValue("@movecode", SystemEnums.EnumCmovesCodes.TaxesDiscount)
                        .AddWithValue("@recno", RecNo)
                        .AddWithValue("@groupkey", GrpKey)
                    End With
                    Cmd.ExecuteNonQuery()
                    ' The first inserted row supplies the key. It was sent groupkey 0, so it is
                    ' updated to point to itself. For example, new serial 901 gets groupkey 901,
                    ' and every later row is sent 901.
                    If GrpKey = 0 Then
                        GrpKey = Cmd.Parameters("@newcode").Value
                        Cmd = New SqlCommand("update cmoves set groupkey=serial where serial=@newcode", CN, DBTrans)
                        With Cmd.Parameters
                            .AddWithValue("@newcode", GrpKey)
                        End With
                        Cmd.ExecuteNonQuery()
                    End If
                Next
                ' This row has sourcedoc 0 and no @document value. If Invoices is empty, GrpKey is
                ' still 0 and the row is not grouped.
                If DirectDiscountAmount <> 0 Then
                    Dim Cmd As SqlCommand = StartupRoutines.DB.GetCommand("addcmove", CN, DBTrans, True, True, True, True)
                    With Cmd.Parameters
                        .AddWithValue("@movedate", MoveDate)
                        .AddWithValue("@client", Client)
                        .AddWithValue("@movetext", MoveText)
                        .AddWithValue("@discount", DirectDiscountAmount)
                        .AddWithValue("@sourcedoc", 0) 'Direct Discount
                        .AddWithValue("@movecode", SystemEnums.EnumCmovesCodes.TaxesDiscount)
                        .AddWithValue("@recno", RecNo)
                        .AddWithValue("@groupkey", GrpKey)
                    End With
                    Cmd.ExecuteNonQuery()
                End If
                DBTrans.Commit()
                CN.Close()
                Return True
            Catch ex As Exception
                ' DBTrans is Nothing when the failure happened in CN.Open, so it is checked before
                ' rolling back.
                If Not IsNothing(DBTrans) Then DBTrans.Rollback()
                LogError(ex.ToString)
                Return False
            End Try
        End Using
    End Function


#Region " Duplicat Checking on Unique Columns (Phone,mobile,Fax,TaxesNo,CommercialNo)"

    ''' <summary>
    ''' Counts clients whose phone equals the value exactly. _SerialToExclude skips the record being
    ''' edited, so it is not reported as its own duplicate; for example, serial 40 passes " and
    ''' serial&lt;&gt;40". On any error it logs and returns False, which reads as "no duplicate".
    ''' </summary>
    Public Function IfRecordExists_Phone_NoExceptionHandling(_ValueToCheck As String, Optional _SerialToExclude As Integer = 0) As Boolean
        Using CN As New SqlConnection(ConnStr)
            Try
                Using CM As New SqlCommand("select count(*) from clients where phone=@fieldvalue" & IIf(_SerialToExclude = 0, "", " and serial<>" & _SerialToExclude), CN)
                    With CM.Parameters
                        .AddWithValue("@fieldvalue", _ValueToCheck)
                    End With
                    CN.Open()
                    ' A count of 0 means free; any count of 1 or more returns True. The connection
                    ' is closed on both branches before returning.
                    If CM.ExecuteScalar = 0 Then CN.Close() : Return False Else CN.Close() : Return True
                End Using
            Catch ex As Exception
                LogError(ex.ToString & " :: @ClientAccount.IfRecordExists_Phone_NoExceptionHandling")
                Return False
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Same count-and-exclude test as the phone check, applied to the mobile column, with False
    ''' returned on error.
    ''' </summary>
    Public Function IfRecordExists_Mobile_NoExceptionHandling(_ValueToCheck As String, Optional _SerialToExclude As Integer = 0) As Boolean
        Using CN As New SqlConnection(ConnStr)
            Try
                Using CM As New SqlCommand("select count(*) from clients where mobile=@fieldvalue" & IIf(_SerialToExclude = 0, "", " and serial<>" & _SerialToExclude), CN)
                    With CM.Parameters
                        .AddWithValue("@fieldvalue", _ValueToCheck)
                    End With
                    CN.Open()
                    If CM.ExecuteScalar = 0 Then CN.Close() : Return False Else CN.Close() : Return True
                End Using
            Catch ex As Exception
                LogError(ex.ToString & " :: @ClientAccount.IfRecordExists_Mobile_NoExceptionHandling")
                Return False
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Same test on the fax column. Callers that pass an empty string will match every client whose
    ''' fax is also empty.
    ''' </summary>
    Public Function IfRecordExists_Fax_NoExceptionHandling(_ValueToCheck As String, Optional _SerialToExclude As Integer = 0) As Boolean
        Using CN As New SqlConnection(ConnStr)
            Try
                Using CM As New SqlCommand("select count(*) from clients where fax=@fieldvalue" & IIf(_SerialToExclude = 0, "", " and serial<>" & _SerialToExclude), CN)
                    With CM.Parameters
                        .AddWithValue("@fieldvalue", _ValueToCheck)
                    End With
                    CN.Open()
                    If CM.ExecuteScalar = 0 Then CN.Close() : Return False Else CN.Close() : Return True
                End Using
            Catch ex As Exception
                LogError(ex.ToString & " :: @ClientAccount.IfRecordExists_Fax_NoExceptionHandling")
                Return False
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Same test on commercialno, with the same error result of False.
    ''' </summary>
    Public Function IfRecordExists_CommercialNo_NoExceptionHandling(_ValueToCheck As String, Optional _SerialToExclude As Integer = 0) As Boolean

        Using CN As New SqlConnection(ConnStr)
            Try
                Using CM As New SqlCommand("select count(*) from clients where commercialno=@fieldvalue" & IIf(_SerialToExclude = 0, "", " and serial<>" & _SerialToExclude), CN)
                    With CM.Parameters
                        .AddWithValue("@fieldvalue", _ValueToCheck)
                    End With
                    CN.Open()

                    If CM.ExecuteScalar = 0 Then CN.Close() : Return False Else CN.Close() : Return True

                End Using
            Catch ex As Exception
                LogError(ex.ToString & " :: @ClientAccount.IfRecordExists_CommercialNo_NoExceptionHandling")
                Return False
            End Try
        End Using

    End Function

    ''' <summary>
    ''' Same test on taxesno, excluding _SerialToExclude when it is nonzero.
    ''' </summary>
    Public Function IfRecordExists_TaxesNo_NoExceptionHandling(_ValueToCheck As String, Optional _SerialToExclude As Integer = 0) As Boolean
        Using CN As New SqlConnection(ConnStr)
            Try
                Using CM As New SqlCommand("select count(*) from clients where taxesno=@fieldvalue" & IIf(_SerialToExclude = 0, "", " and serial<>" & _SerialToExclude), CN)
                    With CM.Parameters
                        .AddWithValue("@fieldvalue", _ValueToCheck)
                    End With
                    CN.Open()
                    If CM.ExecuteScalar = 0 Then CN.Close() : Return False Else CN.Close() : Return True
                End Using
            Catch ex As Exception
                LogError(ex.ToString & " :: @ClientAccount.IfRecordExists_TaxesNo_NoExceptionHandling")
                Return False
            End Try
        End Using
    End Function

#End Region

#End Region


#Region "IDisposable Support"
    ''' <summary>
    ''' Records that Dispose already ran, so repeated calls do nothing more.
    ''' </summary>
    Private disposedValue As Boolean

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' The disposing branch is empty because the class owns no disposable members. Every
        ' connection is opened and closed within a single method.
        If Not Me.disposedValue Then
            If disposing Then

            End If

        End If
        Me.disposedValue = True
    End Sub


    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
