' Reads and writes supplier accounts: a suppliers master table and a suppmoves ledger in which
' each move carries invoice, payment, return and discount amounts. An instance is bound to one
' supplier serial and to a connection string taken at construction. Its instance methods filter
' moves, read the supplier's basic data, shift balance between two documents of the same supplier
' in one transaction, and build account statements in base amounts or in a single coin. Shared
' methods insert moves inside a caller's transaction, create a supplier with an optional opening
' balance, and look suppliers up by filters, code or name. Nested data objects carry single rows,
' and their HasData flag reports whether a row was actually found and loaded.
Imports MC_SharedTranslation.MC_Translation
Imports SoftexEngine.Softex_Library_Variables_and_Routines
Imports SoftexEngine.OptionalParameters
Public Class SupplierAccount
    Implements IDisposable
    ''' <summary>
    ''' Supplier serial this instance works on. It is the supplier filter in BasicData and in both
    ''' statement reports, and the supplier of the rows written by AddInternalBalanceShift.
    ''' </summary>
    Private Serial As Integer = 0
    ''' <summary>
    ''' Captured once in the constructor. GetAccountStatmentReport and GetFullTable fetch their own
    ''' connection string instead of using this one.
    ''' </summary>
    Private ConnStr As String = ""
    ''' <summary>
    ''' Only stores values and touches no database, so an unknown supplier code shows up later as
    ''' HasData False or as empty results.
    ''' </summary>
    Public Sub New(ByVal SupplierCode As Integer)
        Me.Serial = SupplierCode
        Me.ConnStr = GetConStr()
    End Sub
#Region " Add Move Functions "
    ''' <summary>
    ''' Inserts one suppmoves row on the caller's open connection and transaction. Nothing is
    ''' committed or rolled back here, so several inserts can succeed or fail together, as
    ''' AddInternalBalanceShift relies on. Amounts are stored exactly as passed, signs included.
    ''' Exceptions are not caught and reach the caller, which then decides whether to abandon its
    ''' transaction.
    ''' </summary>
    Public Shared Function AddSuppMoveInTrans(ByVal Supplier As Integer, ByVal MoveDate As Integer, ByVal Document As Integer, ByVal safemove As Integer, ByVal MoveText As String, ByVal invoices As Decimal, ByVal payments As Decimal, ByVal returned As Decimal, ByVal discount As Decimal, ByVal movecode As EnumSuppMovesCodes, ByVal guard As Integer, ByVal bankmove As Integer, ByVal sourcedoc As Integer, ByVal recno As Integer, ByVal groupkey As Integer, ByVal coin As Integer, ByVal CoinRate As Decimal, ByRef CN As SqlClient.SqlConnection, ByRef DBTrans As SqlClient.SqlTransaction, ByVal CC As Integer, ByVal Activity As Integer, ByVal Adjustment As Integer) As Integer
        Using SuppMoveCmd As New SqlClient.SqlCommand("insert into suppmoves (supplier,movedate,document,safemove,movetext,invoices,payments,returned,discount,movecode,guard,bankmove,sourcedoc,recno,groupkey,coin,coinrate,cc,activity,scode,adjustment) values (@supplier,@movedate,@document,@safemove,@movetext,@invoices,@payments,@returned,@discount,@movecode,@guard,@bankmove,@sourcedoc,@recno,@groupkey,@coin,@coinrate,@cc,@activity,@scode,@adjustment);select @@identity", CN, DBTrans)
            With SuppMoveCmd.Parameters
                .AddWithValue("@supplier", Supplier)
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
                .AddWithValue("@scode", Scode)
                .AddWithValue("@adjustment", Adjustment)
            End With
            ' The command is a batch of an insert followed by select @@identity, so ExecuteScalar
            ' returns the identity of the row just inserted. That value is converted to Integer on
            ' return.
            Return SuppMoveCmd.ExecuteScalar
        End Using
    End Function
    ''' <summary>
    ''' Rewrites only the cc and activity columns of the move with the given serial, on its own
    ''' connection and outside any transaction. The affected-row count is not checked, so a serial
    ''' that matches no row still returns True. Any exception is logged and returns False.
    ''' </summary>
    Public Shared Function UpdateCCandActivityofSuppmoveRecord(ByVal Suppmove As Integer, ByVal CC As Integer, ByVal Activity As Integer) As Boolean
        Using Cnx As New SqlClient.SqlConnection(DB.ExposeDbCnString(1234))
            Try
                Using Command As New SqlClient.SqlCommand("update suppmoves set cc=@cc,activity=@activity where serial=@serial", Cnx)
                    With Command.Parameters
                        .AddWithValue("@cc", CC)
                        .AddWithValue("@activity", Activity)
                        .AddWithValue("@serial", Suppmove)
                    End With
                    Cnx.Open()
                    Command.ExecuteNonQuery()
                    Cnx.Close()
                    Return True
                End Using
            Catch ex As Exception
                LogError(ex.ToString)
                Return False
            End Try
        End Using
    End Function
#End Region
#Region " Related Objects "
    ''' <summary>
    ''' One suppmoves row held as plain fields. The constructor takes Discount before Returned,
    ''' unlike the insert column order, so callers must pass arguments in this constructor's order.
    ''' </summary>
    Public Class ObjSuppmoveRecord
        Public HasData As Boolean
        Public Serial, MoveDate, Supplier, Document, SafeMove As Integer
        Public MoveText As String
        Public Invoices, Payments, Discount, Returned As Decimal
        Public MoveCode As EnumSuppMovesCodes
        Public Guard, BankMove, SourceDoc, RecNo, GroupKey As Integer
        Public Sub New(ByVal _Serial As Integer, ByVal _Movedate As Integer, ByVal _Supplier As Integer, ByVal _Document As Integer, ByVal _Safemove As Integer, ByVal _Movetext As String, ByVal _Invoices As Decimal, ByVal _Payments As Decimal, ByVal _Discount As Decimal, ByVal _Returned As Decimal, ByVal _MoveCode As EnumSuppMovesCodes, ByVal _Guard As Integer, ByVal _BankMove As Integer, ByVal _SourceDoc As Integer, ByVal _RecNo As Integer, ByVal _GroupKey As Integer)
            Serial = _Serial
            MoveDate = _Movedate
            Supplier = _Supplier
            Document = _Document
            SafeMove = _Safemove
            MoveText = _Movetext
            Invoices = _Invoices
            Payments = _Payments
            Discount = _Discount
            Returned = _Returned
            MoveCode = _MoveCode
            Guard = _Guard
            BankMove = _BankMove
            SourceDoc = _SourceDoc
            RecNo = _RecNo
            GroupKey = _GroupKey
            ' Only the full constructor marks the record as loaded, so a record built without
            ' arguments reads as empty.
            HasData = True
        End Sub
        Public Sub New()
            HasData = False
        End Sub
    End Class
    ''' <summary>
    ''' Holder filled by the BasicData property. HasData stays False unless a suppliers row was read
    ''' without error.
    ''' </summary>
    Public Class ObjSupplierBasicData
        Public Name, Address, ContactPerson, CommercialNo, TaxesNo As String
        Public BranchCode, FreeDays, AccountingCode As Integer
        Public Creditlimit As Decimal
        Public Status As EnumStatus
        Public HasData As Boolean
        Public Sub New()
            HasData = False
        End Sub
    End Class
    ''' <summary>
    ''' A taxes-discount move together with its supplier's name and the invoice it refers to. The
    ''' source invoice fields default to 0 and keep that value when the move has no source document.
    ''' </summary>
    Public Class ObjTaxesDiscountDoc
        Public MoveDate As Integer
        Public SupplierName As String
        Public SupplierCode As Integer
        Public MoveText As String
        Public RecNo As Integer
        Public SavedOn As Date
        Public Discount As Decimal = 0
        Public SourceInvoiceCode As Integer = 0
        Public SourceInvoiceAmount As Decimal = 0
        Public SourceInvoiceSerial As Integer = 0
        Public HasData As Boolean = False
        ''' <summary>
        ''' Reads the move only if its movecode is Taxes_Discount, joining suppliers for the name. A
        ''' missing row is thrown into this method's own catch, which logs it and leaves HasData
        ''' False. A nonzero sourcedoc is then opened as a document to copy that document's code and
        ''' net amount. Callers should check HasData.
        ''' </summary>
        Public Function LoadDocData(ByVal SuppMoveSerial As Integer) As Boolean
            Using CN As New SqlClient.SqlConnection(DB.ExposeDbCnString(1234))
                ' Because of the inner join, a move whose supplier row is missing is treated the
                ' same as a move that does not exist.
                Dim cmd As New SqlClient.SqlCommand("select suppmoves.movedate,suppmoves.movetext,suppmoves.discount,suppmoves.sourcedoc,suppmoves.servernow,suppliers.name,suppmoves.supplier,suppmoves.recno from suppmoves inner join suppliers on suppliers.serial=suppmoves.supplier where suppmoves.serial=@serial and suppmoves.movecode=@movecode", CN)
                With cmd.Parameters
                    .AddWithValue("@movecode", EnumSuppMovesCodes.Taxes_Discount)
                    .AddWithValue("@serial", SuppMoveSerial)
                End With
                Try
                    CN.Open()
                    Dim RD As SqlClient.SqlDataReader = cmd.ExecuteReader
                    If RD.Read Then
                        HasData = True
                        MoveDate = CInt(RD("movedate"))
                        SupplierName = RD("name")
                        SupplierCode = RD("supplier")
                        MoveText = RD("movetext")
                        RecNo = CInt(RD("recno"))
                        SavedOn = CDate(RD("servernow"))
                        Me.Discount = CDec(RD("discount"))
                        Me.SourceInvoiceSerial = CInt(RD("sourcedoc"))
                    Else
                        HasData = False
                    End If
                    RD.Close()
                    CN.Close()
                    ' Throwing here sends the not-found case through the catch block, so it is
                    ' logged like any other failure.
                    If HasData = False Then Throw New Exception("Record Serial: " & SuppMoveSerial & " Not Found By Query")
                    ' A sourcedoc of 0 means there is no source invoice, so no document is opened.
                    If Me.SourceInvoiceSerial <> 0 Then
                        Using DocItem As New DocumentAccount_Base(Me.SourceInvoiceSerial)
                            With DocItem.DocHeader
                                Me.SourceInvoiceCode = .Code
                                Me.SourceInvoiceAmount = .Net
                            End With
                        End Using
                    End If
                Catch ex As Exception
                    LogError(ex.ToString)
                    ' This also covers a failure while opening the source document. In that case
                    ' HasData ends up False even though the move fields were already filled.
                    Me.HasData = False
                End Try
            End Using
        End Function
    End Class
#End Region
#Region " Suppmoves Related  "
    Public Function GetSuppmovesDataObjectsList(ByVal _serial As OptionalInteger, ByVal _Movedate As ObjRangeFilter, ByVal _Supplier As OptionalInteger, ByVal _Document As OptionalInteger, ByVal _Safemove As OptionalInteger, ByVal _BankMove As OptionalInteger) As List(Of ObjSuppmoveRecord)
        Using CN As New SqlClient.SqlConnection(Me.ConnStr)
            Try
                ' When the serial filter is off, " serial<>0" fills the first slot so every later
                ' clause can start with " and ". Parameters are bound by name, so the order of the
                ' Add calls below does not matter.
                Using CMD As New SqlClient.SqlCommand("select * from suppmoves where" & IIf(_serial.Enabled, " serial=@serial", " serial<>0") & IIf(_Movedate.Enabled, " and movedate between @startx and @endx", "") & IIf(_Supplier.Enabled, " and supplier=@supplier", "") & IIf(_Document.Enabled, " and document=@document", "") & IIf(_Safemove.Enabled, " and safemove=@safemove", "") & IIf(_BankMove.Enabled, " and bankmove=@bankmove", ""), CN)
                    With CMD.Parameters
                        If _serial.Enabled Then .AddWithValue("@serial", _serial.Value)
                        If _Movedate.Enabled Then
                            .AddWithValue("@startx", _Movedate.FromValue)
                            .AddWithValue("@endx", _Movedate.ToValue)
                        End If
                        If _Supplier.Enabled Then .AddWithValue("@supplier", _Supplier.Value)
                        If _Document.Enabled Then .AddWithValue("@document", _Document.Value)
                        If _Safemove.Enabled Then .AddWithValue("@safemove", _Safemove.Value)
                        If _BankMove.Enabled Then .AddWithValue("@bankmove", _BankMove.Value)
                    End With
                    Using DA As New SqlClient.SqlDataAdapter(CMD)
                        Using DT As New DataTable
                            DA.Fill(DT)
                            Dim ObjectsList As New List(Of ObjSuppmoveRecord)
                            For Each DR As DataRow In DT.Rows
                                With DR
                                    ' Each column is cast directly, so a DBNull in any of them
                                    ' throws and the whole call returns Nothing. Arguments follow
                                    ' the constructor order, with discount before returned.
                                    ObjectsList.Add(New ObjSuppmoveRecord(CInt(.Item("serial")), CInt(.Item("movedate")), CInt(.Item("supplier")), CInt(.Item("document")), CInt(.Item("safemove")), CStr(.Item("movetext")), CDec(.Item("invoices")), CDec(.Item("payments")), CDec(.Item("discount")), CDec(.Item("returned")), CType(.Item("movecode"), EnumSuppMovesCodes), CInt(.Item("guard")), CInt(.Item("bankmove")), CInt(.Item("sourcedoc")), CInt(.Item("recno")), CInt(.Item("groupkey"))))
                                End With
                            Next
                            Return ObjectsList
                        End Using
                    End Using
                End Using
            Catch ex As Exception
                LogError(ex.ToString & " :: @ MC_Shared.SupplierAccount.GetSuppmovesDataObjectsList")
                Return Nothing
            End Try
        End Using
    End Function
#End Region
#Region " BalanceShift"
    Public Function AddInternalBalanceShift(ByVal MoveDate As Integer, ByVal MoveText As String, ByVal invoices As Decimal, ByVal Payments As Decimal, ByVal Discount As Decimal, ByVal Returned As Decimal, ByVal FromDocument As Integer, ByVal FromSourceDocument As Integer, ByVal ToDocument As Integer, ByVal ToSourceDocument As Integer, ByVal _Coin As Integer, ByVal _CoinRate As Decimal) As Boolean
        Using cn As New SqlClient.SqlConnection(Me.ConnStr)
            Dim DBTrans As SqlClient.SqlTransaction = Nothing
            Try
                cn.Open()
                DBTrans = cn.BeginTransaction
                ' Both rows use InternalBalanceShif_Same_Supplier. GetAccountStatmentReport can
                ' hide that code, and because the two rows cancel out, hiding them leaves the
                ' period totals the same.
                Dim DeductedBalanceSerial As Integer = AddSuppMoveInTrans(Me.Serial, MoveDate, FromDocument, 0, MoveText, invoices * -1, Payments * -1, Returned * -1, Discount * -1, EnumSuppMovesCodes.InternalBalanceShif_Same_Supplier, 0, 0, FromSourceDocument, 0, 0, _Coin, _CoinRate, cn, DBTrans, 0, 0, 0)
                Dim CreditBalanceSerial As Integer = AddSuppMoveInTrans(Me.Serial, MoveDate, ToDocument, 0, MoveText, invoices, Payments, Returned, Discount, EnumSuppMovesCodes.InternalBalanceShif_Same_Supplier, 0, 0, ToSourceDocument, 0, 0, _Coin, _CoinRate, cn, DBTrans, 0, 0, 0)
                ' The group key can only be set after both inserts, because the deducted row's
                ' serial is not known earlier. The deducted row points to itself, and the credit
                ' row then points to it, which links the pair.
                UpdateGroupKeyBySerial(DeductedBalanceSerial, DeductedBalanceSerial, cn, DBTrans)
                UpdateGroupKeyBySerial(CreditBalanceSerial, DeductedBalanceSerial, cn, DBTrans)
                ' Commit happens only after all four statements succeed, so a failure part way
                ' leaves neither row committed.
                DBTrans.Commit()
                cn.Close()
                Return True
            Catch ex As Exception
                LogError(ex.ToString)
                Return False
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Runs on the caller's connection and transaction, with no open, commit or error handling of
    ''' its own. A failure therefore reaches the caller before it commits.
    ''' </summary>
    Public Sub UpdateGroupKeyBySerial(ByVal SuppmoveSerial As Integer, ByVal GroupKey As Integer, ByVal CN As SqlClient.SqlConnection, ByVal DBTrans As SqlClient.SqlTransaction)
        Dim cmd As New SqlClient.SqlCommand("update suppmoves set groupkey=@groupkey where serial=@serial", CN, DBTrans)
        With cmd.Parameters
            .AddWithValue("@serial", SuppmoveSerial)
            .AddWithValue("@groupkey", GroupKey)
        End With
        cmd.ExecuteNonQuery()
    End Sub
#End Region
#Region "  Add Supplier Account Functions"
    Public Shared Function AddSupplierAccount(ByVal Name_ As String, ByVal Phone_ As String, ByVal Fax_ As String, ByVal Mobile_ As String, ByVal Address_ As String, ByVal Person_ As String, ByVal Status As EnumStatus, ByVal Branch_ As Integer, ByVal Code_ As Integer, ByVal StartingBalanceDate_ As Integer, ByVal StartingBalanceValue_ As Decimal, Optional ByVal DBConnectionString_Override_ As String = "", Optional ByVal WorkingHours_ As String = "", Optional ByVal WeekEndDays_ As String = "") As OptionalInteger
        Dim ConnStr As String = GetConStr()
        If DBConnectionString_Override_.Trim.Length > 0 Then ConnStr = DBConnectionString_Override_
        Using CN As New SqlClient.SqlConnection(ConnStr)
            Dim DBTrans As SqlClient.SqlTransaction = Nothing
            Try
                CN.Open()
                DBTrans = CN.BeginTransaction
                Dim cmd As SqlClient.SqlCommand = DB.GetCommand("addsupplier", CN, DBTrans, True, True, True, True)
                With cmd.Parameters
                    .AddWithValue("@name", Name_)
                    .AddWithValue("@phone", Phone_)
                    .AddWithValue("@fax", Fax_)
                    .AddWithValue("@mobile", Mobile_)
                    .AddWithValue("@address", Address_)
                    .AddWithValue("@person", Person_)
                    .AddWithValue("@status", Status)
                    .AddWithValue("@branch", Branch_)
                    .AddWithValue("@code", Code_)
                    .AddWithValue("@workingHours", WorkingHours_)
                    .AddWithValue("@WeekEndDays", WeekEndDays_)
                End With
                cmd.ExecuteNonQuery()
                Dim NewSerial As Integer = cmd.Parameters("@newcode").Value
                ' A zero balance writes no move. A negative value is stored as negative invoices,
                ' which lowers the supplier's balance.
                If StartingBalanceValue_ <> 0 Then
                    ' The variable is reassigned to a fresh command for the second procedure,
                    ' still on the same connection and transaction.
                    cmd = DB.GetCommand("addsuppmove", CN, DBTrans, True, True, True, True)
                    With cmd.Parameters
                        .AddWithValue("@movedate", StartingBalanceDate_)
                        .AddWithValue("@supplier", NewSerial)
                        .AddWithValue("@movetext", AccountingTerms.StartingBalance)
                        .AddWithValue("@invoices", StartingBalanceValue_)
                        .AddWithValue("@movecode", EnumSuppMovesCodes.StartingBalance)
                    End With
                    cmd.ExecuteNonQuery()
                End If
                DBTrans.Commit()
                CN.Close()
                ' Called only after the commit, with the same connection string used for the
                ' inserts.
                UpdateKey("suppliers", ConnStr)
                Return New OptionalInteger(True, NewSerial)
            Catch ex As Exception
                ' The rollback runs only if the transaction was actually started. If the
                ' connection failed to open, DBTrans is still Nothing and is skipped.
                If IsNothing(DBTrans) = False Then DBTrans.Rollback()
                Return New OptionalInteger(False, 0)
            End Try
        End Using
    End Function
#End Region
#Region " Properties "
    ''' <summary>
    ''' Queries the database on every access and returns a new object each time, so callers should
    ''' keep the result rather than read the property repeatedly. No row, or any error, gives
    ''' HasData False.
    ''' </summary>
    Public ReadOnly Property BasicData() As ObjSupplierBasicData
        Get
            Dim ObjectData As New ObjSupplierBasicData
            With ObjectData
                Using CN As New SqlClient.SqlConnection(Me.ConnStr)
                    Dim cmd As New SqlClient.SqlCommand("select name,address,person,branch,status,commercialno,taxesno,climit,freedays,code from suppliers where serial=@serial", CN)
                    cmd.Parameters.AddWithValue("@serial", Me.Serial)
                    Try
                        CN.Open()
                        Dim RD As SqlClient.SqlDataReader = cmd.ExecuteReader
                        If RD.Read = True Then
                            With ObjectData
                                ' Each cast expects a non-null value. A NULL column throws, and
                                ' the catch then marks the object empty even though fields set
                                ' before it keep their values.
                                .AccountingCode = CInt(RD("code"))
                                .Address = CStr(RD("address"))
                                .BranchCode = CInt(RD("branch"))
                                .CommercialNo = CStr(RD("commercialno"))
                                .ContactPerson = CStr(RD("person"))
                                .Creditlimit = CDec(RD("climit"))
                                .FreeDays = CInt(RD("freedays"))
                                .Name = CStr(RD("name"))
                                .Status = CType(RD("status"), EnumStatus)
                                .TaxesNo = CStr(RD("taxesno"))
                                .HasData = True
                            End With
                        Else
                            ObjectData.HasData = False
                        End If
                        RD.Close()
                        CN.Close()
                    Catch ex As Exception
                        LogError(ex.ToString)
                        ObjectData.HasData = False
                    End Try
                End Using
            End With
            Return ObjectData
        End Get
    End Property
#End Region
#Region " Tax & Discount Doc Related "
    ''' <summary>
    ''' Thin wrapper around LoadDocData. It does not check that the move belongs to this instance's
    ''' supplier, and callers learn the outcome only from HasData.
    ''' </summary>
    Public Function GetTaxesDiscountRecord(ByVal SuppMoveSerial As Integer) As ObjTaxesDiscountDoc
        Dim ObjectData As New ObjTaxesDiscountDoc
        ObjectData.LoadDocData(SuppMoveSerial)
        Return ObjectData
    End Function
#End Region
#Region " Reports "
    ''' <summary>
    ''' Builds a statement for this supplier. The opening balance is the sum of
    ''' invoices-payments-returned-discount over all moves before FromDate. The moves from FromDate
    ''' to ToDate follow, ordered by date and then serial. Example: earlier invoices 500 and
    ''' payments 200 give an opening row with invoices 300. Errors go to ThrowError and return
    ''' Nothing.
    ''' </summary>
    Public Function GetAccountStatmentReport(ByVal FromDate As Integer, ByVal ToDate As Integer, ByVal ShowDocument As Boolean, ByVal ShowDocumentRemarks As Boolean, ByVal _ShowInternalAdjustments As Boolean, Optional ByVal DBConnString_Override_ As String = "") As DataTable
        Dim ConnectionString As String = GetConStr()
        If DBConnString_Override_.Trim.Length > 0 Then ConnectionString = DBConnString_Override_
        Using CN As New SqlClient.SqlConnection(ConnectionString)
            Try
                Dim DT As New DataTable("d")
                ' isnull turns the sum of no rows into 0, so a supplier with no earlier moves gets
                ' no opening row.
                Using CMD As New SqlClient.SqlCommand("select isnull(sum(invoices-payments-returned-discount),0) from suppmoves where supplier=@supplier and movedate<@startx", CN)
                    CMD.CommandTimeout = 240
                    With CMD.Parameters
                        .AddWithValue("@supplier", Me.Serial)
                        .AddWithValue("@startx", FromDate)
                    End With
                    CN.Open()
                    Dim PrevBalance As Decimal = CDec(CMD.ExecuteScalar)
                    CN.Close()
                    ' The same command is reused, so @supplier and @startx stay bound and only
                    ' @endx is added. The DocRemarks subquery returns an empty string for document
                    ' 0 or for a document that does not exist.
                    CMD.CommandText = "Select movedate,movetext,invoices,returned,payments,discount" & IIf(ShowDocument, ",document", "") & IIf(ShowDocumentRemarks, ",isnull(CASE suppmoves.document when 0 then '' else (select remarks from documents where documents.serial=suppmoves.document) end,'') as DocRemarks", "") & " from suppmoves where supplier=@supplier and movedate between @Startx and @Endx"
                    With CMD.Parameters
                        .AddWithValue("@endx", ToDate)
                        If _ShowInternalAdjustments = False Then
                            ' Excluding internal shifts applies only to the listed period. The
                            ' opening balance query above still includes them, but each shift pair
                            ' nets to zero.
                            CMD.CommandText &= " and movecode<>@internaladjustment"
                            .AddWithValue("@internaladjustment", EnumSuppMovesCodes.InternalBalanceShif_Same_Supplier)
                        End If
                    End With

                    ' Appended last so that the optional movecode filter stays before the order
                    ' by.
                    CMD.CommandText &= " order by movedate,serial"
                    Using DA As New SqlClient.SqlDataAdapter(CMD)
                        DA.Fill(DT)
                        If ShowDocumentRemarks Then
                            For Each DR As DataRow In DT.Rows
                                If IsDBNull(DR("DocRemarks")) = False AndAlso DR("docremarks").ToString.Trim.Length > 0 Then
                                    ' Remarks are joined to the move text on a new line, so each
                                    ' report row shows them under its text.
                                    DR("movetext") &= Environment.NewLine & DR("DocRemarks")
                                End If
                            Next
                        End If
                        ' The opening row is appended after the period rows and has no movedate.
                        ' Its amount goes in invoices and keeps its sign.
                        If PrevBalance <> 0 Then
                            Dim NewRow As DataRow = DT.NewRow
                            With NewRow
                                .Item("invoices") = PrevBalance
                                .Item("movetext") = AccountingTerms.StartingBalance
                                .Item("payments") = 0
                                .Item("returned") = 0
                                .Item("discount") = 0
                            End With
                            DT.Rows.Add(NewRow)
                        End If
                    End Using
                End Using
                ' Marks the edited and added rows as unchanged before the table is handed back.
                DT.AcceptChanges()
                Return DT
            Catch ex As Exception
                ThrowError(ex.ToString & " :: @supplieraccount.GetAccountStatmentReport")
                Return Nothing
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Builds the statement for one coin, dividing each amount by its row's coinrate. The opening
    ''' balance uses an average rate equal to the base sum divided by the coin sum. Example: earlier
    ''' moves of 1000 at rate 5 and 600 at rate 3 give 400 coin and 1600 base, so the rate is 4.
    ''' Errors are logged and whatever the table holds is returned, never Nothing.
    ''' </summary>
    Public Function GetAccountCoinStatmentReport(ByVal FromDate As Integer, ByVal ToDate As Integer, ByVal ShowDocument As Boolean, ByVal Coin As Integer) As DataTable
        Dim DT As New DataTable("d")
        Using CN As New SqlClient.SqlConnection(Me.ConnStr)
            Try
                Using CMD As New SqlClient.SqlCommand("select isnull(sum((invoices-payments-returned-discount)/coinrate),0) as prevbalance_coin,isnull(sum(invoices-payments-returned-discount),0) as prevbalance from suppmoves where supplier=@supplier and movedate<@startx and coin=@coin", CN)
                    CMD.CommandTimeout = 240
                    With CMD.Parameters
                        .AddWithValue("@supplier", Me.Serial)
                        .AddWithValue("@startx", FromDate)
                        .AddWithValue("@coin", Coin)
                    End With
                    CN.Open()
                    Dim RD As SqlClient.SqlDataReader = CMD.ExecuteReader
                    Dim PrevBalance As Decimal, PrevBalanceCoined As Decimal, PrevBalanceRate As Decimal
                    If RD.Read Then
                        PrevBalance = CDec(RD("prevbalance"))
                        PrevBalanceCoined = CDec(RD("prevbalance_coin"))
                        ' If the coin balance is zero, the rate stays 0, which avoids dividing by
                        ' zero and also suppresses the opening row further down.
                        If PrevBalanceCoined <> 0 Then
                            PrevBalanceRate = PrevBalance / PrevBalanceCoined
                        End If
                    End If
                    RD.Close() : RD = Nothing
                    CN.Close()
                    CMD.CommandText = "Select movedate,movetext,invoices,returned,payments,discount" & IIf(ShowDocument, ",document", "") & ",coinrate from suppmoves where supplier=@supplier and movedate between @Startx and @Endx and coin=@coin order by movedate,serial"
                    With CMD.Parameters
                        .AddWithValue("@endx", ToDate)
                    End With
                    Using DA As New SqlClient.SqlDataAdapter(CMD)
                        DA.Fill(DT)
                        For Each DR As DataRow In DT.Rows
                            ' Zero amounts are skipped, so they are never divided.
                            If DR("invoices") <> 0 Then DR("invoices") /= DR("coinrate")
                            If DR("returned") <> 0 Then DR("returned") /= DR("coinrate")
                            If DR("payments") <> 0 Then DR("payments") /= DR("coinrate")
                            If DR("discount") <> 0 Then DR("discount") /= DR("coinrate")
                        Next
                        If PrevBalanceRate <> 0 Then
                            Dim NewRow As DataRow = DT.NewRow
                            With NewRow
                                ' PrevBalance divided by PrevBalanceRate equals the coin sum, so
                                ' the opening row shows the coin balance. In the example above
                                ' that is 1600 / 4 = 400.
                                .Item("invoices") = (PrevBalance / PrevBalanceRate)
                                .Item("coinrate") = PrevBalanceRate
                                .Item("movetext") = AccountingTerms.StartingBalance
                                .Item("payments") = 0
                                .Item("returned") = 0
                                .Item("discount") = 0
                            End With
                            DT.Rows.Add(NewRow)
                        End If
                    End Using
                End Using
            Catch ex As Exception
                Dim ErrString As String = ex.ToString
                LogError(ErrString)
            End Try
        End Using
        DT.AcceptChanges()
        Return DT
    End Function
#End Region
#Region "   Load Data   "
    ''' <summary>
    ''' Lists suppliers, inserting the integer filter values straight into the SQL text. "where 1=1"
    ''' lets every filter begin with " and ". A serial of 0 means all suppliers, and ShowAll skips
    ''' the status filter. An enabled branch filter matches exactly. Otherwise a nonzero user branch
    ''' limits rows to branch -1 or that branch; for example, user branch 3 gives " and branch in
    ''' (-1,3)".
    ''' </summary>
    Public Shared Function GetFullTable(ByVal supplierSerial_ As Integer, ByVal StatusFilter_ As EnumStatus, ByVal Branch_ As OptionalInteger) As DataTable
        Using CN As New SqlClient.SqlConnection(GetConStr)
            Try
                Dim SelectQuery As New Text.StringBuilder("Select * from suppliers where 1=1")
                With SelectQuery
                    If supplierSerial_ <> 0 Then .Append(" and serial=").Append(supplierSerial_)
                    If StatusFilter_ <> EnumStatus.ShowAll Then .Append(" and status=").Append(CInt(StatusFilter_))
                    If Branch_.Enabled Then .Append(" and branch=").Append(Branch_.Value)
                    If Branch_.Enabled = False AndAlso Not StartupRoutines.UserBranchCode = 0 Then .Append(" and branch in (-1,").Append(StartupRoutines.UserBranchCode).Append(")")
                End With
                Dim DT As New DataTable("d")
                Using cmd As New SqlClient.SqlDataAdapter(SelectQuery.ToString, CN)
                    cmd.Fill(DT)
                    GetFullTable = DT
                    ' Empties the builder once the query has run.
                    SelectQuery.Length = 0
                End Using
            Catch ex As Exception
                ' On error this reports through ThrowError and returns Nothing.
                SharedFunctions.ThrowError(ex.ToString & " :: @@ MC_Shared.supplierAccount.GetFullTable")
                GetFullTable = Nothing
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Returns the serial of a supplier whose code matches, or 0 when none matches or an error
    ''' occurs. With duplicate codes, the row the server returns first is used, since the query has
    ''' no order by.
    ''' </summary>
    Public Shared Function GetSupplierID_ViaCode(ByVal AccountCode As String, ByVal DBConnString As String) As Integer
        Using CN As New SqlClient.SqlConnection(DBConnString)
            Try
                Using DA As New SqlClient.SqlDataAdapter("select serial from suppliers where code=@code", CN)
                    DA.SelectCommand.Parameters.AddWithValue("@code", AccountCode)
                    Using DT As New DataTable("D")
                        DA.Fill(DT)
                        If DT.Rows.Count = 0 Then Return 0
                        Return CInt(DT.Rows(0).Item("serial"))
                    End Using
                End Using
            Catch ex As Exception
                LogError(ex.ToString & " :: @SupplierAccount.GetSupplierID_ViaCode")
                Return 0
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Same lookup by name, with text matching as the database compares it. An unknown name, or any
    ''' error, gives 0.
    ''' </summary>
    Public Shared Function GetSupplierID_ViaName(ByVal AccountName As String, ByVal DBConnString As String) As Integer
        Using CN As New SqlClient.SqlConnection(DBConnString)
            Try
                Using DA As New SqlClient.SqlDataAdapter("select serial from suppliers where name=@name", CN)
                    DA.SelectCommand.Parameters.AddWithValue("@name", AccountName)
                    Using DT As New DataTable("D")
                        DA.Fill(DT)
                        If DT.Rows.Count = 0 Then Return 0
                        Return CInt(DT.Rows(0).Item("serial"))
                    End Using
                End Using
            Catch ex As Exception
                LogError(ex.ToString & " :: @SupplierAccount.GetSupplierID_ViaName")
                Return 0
            End Try
        End Using
    End Function
#End Region
#Region " ClientObject Disposal "
    Private disposedValue As Boolean = False        ' To detect redundant calls
    ''' <summary>
    ''' Only records that disposal happened. No connection is held between calls, because every
    ''' method opens and disposes its own.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
        End If
        Me.disposedValue = True
    End Sub
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class
