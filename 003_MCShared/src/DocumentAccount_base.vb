Imports System.Data.SqlClient
Imports SoftexDAO
Imports SoftExEngine
Imports SoftExEngine.Data_Handling_Modules
Imports SoftexEngine.Softex_Library_Variables_and_Routines
Imports System.Text
Imports System.Windows.Forms
Imports SoftexEngine.DataStructures
Imports MC_SharedTranslation

''' <summary>
''' Each instance wraps one document serial. IDisposable is implemented only through the empty
''' dispose pattern at the end, so a Using block around an instance just marks it disposed.
''' </summary>
Public Class DocumentAccount_Base
    Implements IDisposable
    ''' <summary>
    ''' Header summary filled by DocHeader. HasData stays False when no documents row has the
    ''' serial, which lets callers tell a missing document apart from one whose amounts are all
    ''' zero. Net is not a column; DocHeader derives it from the other four amounts.
    ''' </summary>
    Public Class DocumentDetailsStructure
        Public HasData As Boolean = False
        Public Code As Integer
        Public DocType As Integer
        Public MoveDate As Integer
        Public HasMovement As Boolean
        Public SideName As String
        Public Amount As Decimal = 0
        Public SalesTaxes As Decimal = 0
        Public Additions As Decimal = 0
        Public Discount As Decimal = 0
        Public Net As Decimal = 0
        Public BaseDocument As Integer = 0
    End Class

    ''' <summary>
    ''' Flat copy of one documents row, filled by GetdocumentDataObject. The OnDoc fields and
    ''' InLinediscount are set only when that call asks for financial details, and the Visa fields
    ''' only when it asks for visa details; otherwise they keep their defaults of 0 or Nothing. When
    ''' no row matches, every field keeps its default, including serial, which stays 0.
    ''' </summary>
    Public Class ObjDocumentBasicData
        Public movedate, serial, code, doctype, store, sidecode As Integer
        Public amount, salestaxes, discount As Decimal
        Public InventorySideCode As Integer
        Public additions As Decimal
        Public remarks As String = ""
        Public scode As Integer
        Public movetext As String = ""
        Public basedocument, salesman, hasmovement, pos As Integer
        Public servernow As Date
        Public safemove As Integer
        Public Discount1, discount2 As Decimal
        Public duedate, docclass As Integer
        Public discount3 As Decimal
        Public shift, cc, coin As Integer
        Public coinrate As Decimal
        Public activity As Integer
        Public OnDocPayments As Decimal
        Public OnDocReturn As Decimal
        Public OnDocTaxesDiscount As Decimal
        Public OnDocDiscount As Decimal
        Public InLinediscount As Decimal
        Public Visatype As Integer
        Public Visano As String
        Public Visacustomername As String
        Public Visacommission As Decimal
        Public VisaPayment As Decimal
        Public POSUnPaid As Decimal
    End Class

    ''' <summary>
    ''' One docremarks row as read by GetDocRemarksObject; serial stays 0 and details stays empty
    ''' when no row matched.
    ''' </summary>
    Public Class ObjDocRemarks
        Public serial As Integer
        Public document As Integer
        Public scode As Integer
        Public details As String = ""
    End Class

    ''' <summary>
    ''' Key of the documents row this instance stands for. The constructor sets it once, and every
    ''' instance member uses it as the query filter.
    ''' </summary>
    Private Serial As Integer

    ''' <summary>
    ''' Cache behind DocHeader. It is filled on the first read and never cleared, so later changes
    ''' to the row are not seen through the same instance; create a new instance to read the row
    ''' again.
    ''' </summary>
    Private _DocumentDetails As DocumentDetailsStructure = Nothing
    Public ReadOnly Property DocHeader() As DocumentDetailsStructure
        Get
            ' The empty structure is stored before the query runs. If the query fails, this call
            ' returns Nothing, but the next call finds the cache set and returns that empty object
            ' with HasData False instead of querying again.
            If IsNothing(_DocumentDetails) Then
                _DocumentDetails = New DocumentDetailsStructure
                Using CN As New SqlConnection(GetConStr)
                    Dim CMD As New SqlCommand("select code,doctype,movedate,hasmovement,movetext,amount,salestaxes,discount,additions,basedocument from documents where serial=@serial", CN)
                    CMD.Parameters.AddWithValue("@serial", Serial)
                    Try
                        CN.Open()
                        Dim dr As SqlDataReader = CMD.ExecuteReader
                        If dr.Read Then
                            With _DocumentDetails
                                .Code = dr("code")
                                .DocType = dr("doctype")
                                .MoveDate = dr("movedate")
                                ' Only a stored value of 1 counts as having movement; 0 or any
                                ' other number gives False.
                                If dr("hasmovement") = 1 Then
                                    .HasMovement = True
                                Else
                                    .HasMovement = False
                                End If
                                .SideName = dr("movetext")
                                .Amount = dr("amount")
                                .SalesTaxes = dr("salestaxes")
                                .Discount = dr("discount")
                                .Additions = dr("additions")
                                ' Net is amount plus taxes plus additions minus discount: for
                                ' amount 100, taxes 14, additions 5 and discount 10 it is 109.
                                .Net = .Amount + .SalesTaxes + .Additions - .Discount
                                .BaseDocument = dr("basedocument")
                                .HasData = True
                            End With
                        End If
                        dr.Close()
                        CN.Close()
                        ' Also reached when no row matched, so the caller gets a structure with
                        ' HasData False rather than Nothing.
                        Return _DocumentDetails
                    Catch ex As Exception
                        ' ThrowError receives the full exception text; if it returns, the getter
                        ' yields Nothing.
                        ThrowError(ex.ToString)
                        Return Nothing
                    End Try
                End Using
            Else
                Return _DocumentDetails
            End If
        End Get
    End Property

    ''' <summary>
    ''' Unlike DocHeader, this queries on every read. A missing row makes ExecuteScalar return
    ''' Nothing, which converts to 0. A row whose doctype is null gives -1 through isnull, and a
    ''' failure is logged and also gives -1.
    ''' </summary>
    Public ReadOnly Property DocType() As Integer
        Get
            Using CN As New SqlConnection(StartupRoutines.DB.ExposeDbCnString(1234))
                Dim CMD As New SqlCommand("select isnull(doctype,-1) from documents where serial=@serial", CN)
                CMD.Parameters.AddWithValue("@serial", Serial)
                Try
                    CN.Open()
                    Dim _DocType As Integer = CMD.ExecuteScalar
                    CN.Close()
                    Return _DocType
                Catch ex As Exception
                    LogError(ex.ToString)
                    Return -1
                End Try
            End Using
        End Get
    End Property

    ''' <summary>
    ''' Queried on each read. A missing row converts to 0 and a null code is mapped to 0 by isnull,
    ''' while a failure is logged and returns -1, so only a negative result signals an error.
    ''' </summary>
    Public ReadOnly Property Code() As Integer
        Get
            Using CN As New SqlConnection(StartupRoutines.DB.ExposeDbCnString(1234))
                Dim CMD As New SqlCommand("select isnull(code,0) from documents where serial=@serial", CN)
                CMD.Parameters.AddWithValue("@serial", Serial)
                Try
                    CN.Open()
                    Dim _DocType As Integer = CMD.ExecuteScalar
                    CN.Close()
                    Return _DocType
                Catch ex As Exception
                    LogError(ex.ToString)
                    Return -1
                End Try
            End Using
        End Get
    End Property

    ''' <summary>
    ''' Gross total less what the database functions report as payments, taxes discount, allowed
    ''' discount and returns for this invoice. For amount 1000, taxes 140, additions 0, discount 40,
    ''' payments 600 and returns 100, with the other two at 0, the result is 400. A missing row
    ''' converts to 0, and a failure is logged and also returns 0, so 0 does not prove the invoice
    ''' is settled.
    ''' </summary>
    Public ReadOnly Property GetSalesDocUnpaidAmount() As Decimal
        Get
            Using CN As New SqlConnection(StartupRoutines.DB.ExposeDbCnString(1234))
                Dim CMD As New SqlCommand("select amount+salestaxes+additions-discount-dbo.getinvoicepayment(serial)-dbo.getinvoicetaxesdiscount(serial)-dbo.getinvoicediscount(serial)-dbo.getinvoicereturn(serial) from documents where serial=@serial", CN)
                CMD.Parameters.AddWithValue("@serial", Serial)
                Try
                    CN.Open()
                    Dim _DocType As Decimal = CMD.ExecuteScalar
                    CN.Close()
                    Return _DocType
                Catch ex As Exception
                    LogError(ex.ToString)
                    Return 0D
                End Try
            End Using
        End Get
    End Property

    ''' <summary>
    ''' True when the document has the movement flag set and its itemmoves rows do not net to zero.
    ''' The query multiplies the flag by the sum of qtyin minus qtyout. A flag of 0, no rows, or
    ''' rows whose in and out quantities cancel (say 10 in and 10 out) all give 0 and therefore
    ''' False, while 5 in and 0 out gives 5 and True. Errors are logged and give False.
    ''' </summary>
    Public ReadOnly Property AffectInventory() As Boolean
        Get
            Using CN As New SqlConnection(StartupRoutines.DB.ExposeDbCnString(1234))
                Try
                    Using CMD As New SqlCommand("select isnull((select isnull(hasmovement,0) from documents where serial=@serial) * (select ISNULL(sum(qtyin-qtyout),0) from itemmoves where document=@serial),0)", CN)
                        CMD.Parameters.AddWithValue("@serial", Serial)
                        CN.Open()
                        Dim Res As Boolean
                        ' Any nonzero product, a negative one included, counts as affecting
                        ' inventory.
                        If CMD.ExecuteScalar = 0 Then Res = False Else Res = True
                        CN.Close()
                        Return Res
                    End Using
                Catch ex As Exception
                    LogError(ex.ToString & " :: @@ DocumentAccount.AffectInventory Property")
                    Return False
                End Try
            End Using
        End Get
    End Property

    ''' <summary>
    ''' Only stores the serial; nothing is read or checked until a member runs, so an unknown serial
    ''' shows up later as empty results or HasData False.
    ''' </summary>
    Public Sub New(ByVal DocSerial_ As Integer)
        Serial = DocSerial_
    End Sub

    ''' <summary>
    ''' Builds a readable multi-line snapshot of the document: header lines from
    ''' GetdocumentDataObject, then one block per detail row from GetDetailsRows. Both
    ''' DeleteDocument routines use it to store the document's content in the user log before
    ''' removing it. Labels come from the translation tables, so the wording follows the active
    ''' language.
    ''' </summary>
    Public ReadOnly Property ToString_Details() As String
        Get
            Dim sb As New StringBuilder
            With sb
                ' Read without financial or visa columns, since only plain header fields are
                ' printed.
                With GetdocumentDataObject(Serial, False, False)
                    sb.Append(MC_Translation.Fields_Common_use.VoucherNo & ": " & .code & " - " & MC_Translation.Fields_Common_use.VoucherType & ": " & SharedFunctions.GetDocname(.doctype, True) & Environment.NewLine)
                    sb.Append(MC_Translation.Fields_Common_use.DateField & ": " & getdate(.movedate).ToShortDateString & MC_Translation.Fields_Common_Use.StoreName & ": " & GetDataBySerial(.store, OfflineStorageModule.GetStoresTbl) & Environment.NewLine)
                    sb.Append(MC_Translation.Fields_Common_use.SideName & ": " & .movetext & Environment.NewLine)
                    ' Salesman, cost center and activity lines are printed only for nonzero keys;
                    ' their names are looked up by serial in the cached offline tables.
                    If Not .salesman = 0 Then
                        sb.Append(MC_Translation.Fields_Common_use.SalesMan & ": " & GetDataBySerial(.salesman, OfflineStorageModule.GetSalesMenTbl) & Environment.NewLine)
                    End If
                    If Not .cc = 0 Then
                        sb.Append(MC_Translation.Fields_Common_Use.CostCenter & ": " & GetDataBySerial(.cc, OfflineStorageModule.GetEntitiesTbl(SystemEnums.EnumEntityType.CostCenter)) & Environment.NewLine)
                    End If
                    If Not .activity = 0 Then
                        sb.Append(MC_Translation.Fields_Common_Use.ActivityAnalysis & ": " & GetDataBySerial(.activity, OfflineStorageModule.GetEntitiesTbl(SystemEnums.EnumEntityType.Activites_Analysis)) & Environment.NewLine)
                    End If
                    ' Remarks are trimmed and skipped when blank.
                    If .remarks.ToString.Trim.Length > 0 Then sb.Append(MC_Translation.Fields_Common_use.Remarks & ": " & .remarks.Trim & Environment.NewLine)
                    ' Stored amounts are divided by the document's coin rate before printing, so
                    ' amount 500 with rate 5 prints 100.00. The format #,##.00 groups thousands
                    ' and always shows two decimals, so 1234.5 prints 1,234.50 and 0.5 prints .50
                    ' with no leading zero.
                    sb.Append(MC_Translation.InventoryVouchers.Fields.ItemsOnlyTotalValue & ": " & (.amount / .coinrate).ToString("#,##.00") & Environment.NewLine)
                    ' The taxes, additions and discount lines are left out when zero; their values
                    ' are divided by the coin rate in the same way.
                    If Not .salestaxes = 0D Then sb.Append(MC_Translation.Keyword_SalesTaxes & ": " & (.salestaxes / .coinrate).ToString("#,##.00") & Environment.NewLine)
                    If Not .additions = 0D Then sb.Append(Softex_IndustryLocalization_Setup_Class.GetDocuments_Additions_FieldTitle & ": " & (.additions / .coinrate).ToString("#,##.00") & Environment.NewLine)
                    If Not .discount = 0D Then sb.Append(Softex_IndustryLocalization_Setup_Class.GetDocuments_Discount_FieldTitle & ": " & (.discount / .coinrate).ToString("#,##.00") & Environment.NewLine)
                    ' Coin 0 prints no currency line; the rate is shown with three decimals, so
                    ' 3.75 prints as 3.750.
                    If Not .coin = 0 Then
                        sb.Append(MC_Translation.Fields_Common_use.CoinName & ": " & SharedFunctions.GetCoinName(.coin) & " - " & MC_Translation.Fields_Common_use.CoinRate & ": " & .coinrate.ToString("0.000"))
                    End If
                End With
                ' Fixed divider with an Arabic heading that does not come from the translation
                ' tables, so it does not change with the language.
                sb.Append(Environment.NewLine & "--------------" & "تفاصيل الفاتورة" & "--------------" & Environment.NewLine)
                ' The item list is loaded once before the loop, so each row's name lookup uses the
                ' same table instead of running a query per row.
                Dim dtItms As DataTable = GetItemsTbl("", "")

                ' Both flags must be True here, because the loop reads the remarks, discount and
                ' discountprecentage columns, which GetDetailsRows selects only when asked.
                For Each r As DataRow In GetDetailsRows(True, True).Rows
                    .Append("|-- " & GetDataBySerial(r("itemcode"), dtItms) & Environment.NewLine)
                    ' Quantities are held per base unit and shown per pack: qty 24 with packsize
                    ' 12 prints 2.00, and a base price of 1.5 with packsize 12 prints a unit price
                    ' of 18.00.
                    .Append(MC_Translation.InventoryVouchers.GridColumns.Qty_ColumnTitle & ": " & Val(r("qty") / r("packsize")).ToString("0.00"))
                    ' A zero price prints no price part.
                    If Not r("price") = 0 Then
                        .Append(" × " & MC_Translation.InventoryVouchers.GridColumns.UnitPrice & ": " & Val(r("price") * r("packsize")).ToString("0.00"))
                    End If
                    .Append(Environment.NewLine)
                    ' For a discounted line, the price before discount adds the per-unit discount
                    ' back and scales by pack size. Price 9, discount 1 and packsize 2 print 20.00
                    ' before discount and a discount of 2.00, followed by the stored percentage.
                    If Not r("discount") = 0 Then
                        .Append("السعر قبل الخصم: " & Val((r("price") + r("discount")) * r("packsize")).ToString("0.00"))
                        .Append("  | قيمة الخصم: " & Val(r("discount") * r("packsize")).ToString("0.00") & " | " & Val(r("discountprecentage")).ToString("0.00") & "%")
                        .Append(Environment.NewLine)
                    End If
                    ' The line tax is shown as a percentage and written without a line break, so
                    ' it shares a line with any remarks that follow.
                    If Not r("salestaxes") = 0 Then .Append(" | " & MC_Translation.Keyword_SalesTaxes & ": " & CDec(r("salestaxes")).ToString("0.00") & "%")
                    If r("remarks").ToString.Trim.Length > 0 Then .Append(MC_Translation.InventoryVouchers.GridColumns.Remarks & ": " & r("remarks").ToString.Trim & Environment.NewLine)
                    ' Each item block ends with a dashed rule and a blank line.
                    .Append("-----------------------------------------------------" & Environment.NewLine & Environment.NewLine)
                Next
            End With
            Return sb.ToString
        End Get
    End Property

    ''' <summary>
    ''' Reads one documents row into an ObjDocumentBasicData. The two flags add columns to the
    ''' SELECT and also decide whether those same columns are read back below, so both places must
    ''' stay in step: reading a column that was not selected throws. When no row matches, a default
    ''' object with serial 0 is returned. On failure ThrowError is called and, if it returns, the
    ''' result is Nothing.
    ''' </summary>
    Public Shared Function GetdocumentDataObject(ByVal Serial_ As Integer, ByVal ShowFinancialDetails_ As Boolean, ByVal ShowVisaPaymentDetails_ As Boolean) As ObjDocumentBasicData
        Dim o As New ObjDocumentBasicData
        Using CN As New SqlConnection(GetConStr)
            Using CMD As New SqlCommand("select InventorySideCode,movedate,code,doctype,store,sidecode,amount,salestaxes,discount,additions,remarks,scode,movetext,basedocument,salesman,hasmovement,pos,posunpaid,servernow,safemove,Discount1,discount2,duedate,docclass,discount3,shift,cc,coin,coinrate,activity" & IIf(ShowFinancialDetails_, ",dbo.getinvoicepayment(serial) as payments,dbo.getinvoicetaxesdiscount(serial) as taxesdiscount,dbo.getinvoicereturn(serial) as [return],dbo.getinvoicediscount(serial) as Alloweddiscount,dbo.GetDocumentInLineDiscount(serial) as inlinediscount", "") & IIf(ShowVisaPaymentDetails_, ",Visatype,Visano,Visacustomername,Visacommission,visapayment", "") & " from documents where serial=@serial", CN)
                CMD.Parameters.AddWithValue("@serial", Serial_)
                Try

                    CN.Open()
                    Dim dr As SqlDataReader = CMD.ExecuteReader
                    If dr.Read Then
                        ' serial is set only when a row was found, so callers can test it against
                        ' 0.
                        o.serial = Serial_
                        o.InventorySideCode = dr("InventorySideCode")
                        o.movedate = dr("movedate")
                        o.code = dr("code")
                        o.doctype = dr("doctype")
                        o.store = dr("store")
                        o.sidecode = dr("sidecode")

                        ' Only the four amount columns are checked for null and default to 0. The
                        ' other columns are assigned directly, so a null in any of them makes the
                        ' conversion throw and sends the whole read into the catch block.
                        If IsDBNull(dr("amount")) Then
                            o.amount = 0D
                        Else
                            o.amount = dr("amount")
                        End If

                        If IsDBNull(dr("salestaxes")) Then
                            o.salestaxes = 0D
                        Else
                            o.salestaxes = dr("salestaxes")
                        End If
                        If IsDBNull(dr("discount")) Then
                            o.discount = 0
                        Else
                            o.discount = dr("discount")
                        End If

                        If IsDBNull(dr("additions")) Then
                            o.additions = 0
                        Else
                            o.additions = dr("additions")
                        End If

                        o.remarks = dr("remarks")
                        o.scode = dr("scode")
                        o.movetext = dr("movetext")
                        o.basedocument = dr("basedocument")
                        o.salesman = dr("salesman")
                        o.hasmovement = dr("hasmovement")
                        o.pos = dr("pos")
                        o.POSUnPaid = dr("posunpaid")
                        o.servernow = dr("servernow")
                        o.safemove = dr("safemove")
                        o.Discount1 = dr("Discount1")
                        o.discount2 = dr("discount2")
                        o.duedate = dr("duedate")
                        o.docclass = dr("docclass")
                        o.discount3 = dr("discount3")
                        o.shift = dr("shift")
                        o.cc = dr("cc")
                        o.coin = dr("coin")
                        o.coinrate = dr("coinrate")
                        o.activity = dr("activity")

                        ' These names are the aliases given to the database function results in
                        ' the SELECT text.
                        If ShowFinancialDetails_ Then
                            o.OnDocPayments = dr("payments")
                            o.OnDocReturn = dr("return")
                            o.OnDocTaxesDiscount = dr("taxesdiscount")
                            o.OnDocDiscount = dr("Alloweddiscount")
                            o.InLinediscount = dr("inlinediscount")
                        End If
                        ' The Visa columns exist in the reader only when they were requested.
                        If ShowVisaPaymentDetails_ Then
                            o.Visacommission = dr("Visacommission")
                            o.Visacustomername = dr("Visacustomername")
                            o.Visano = dr("visano")
                            o.Visatype = dr("visatype")
                            o.VisaPayment = dr("visapayment")
                        End If

                    End If
                    dr.Close()
                    dr = Nothing
                    CN.Close()
                    Return o
                Catch ex As Exception
                    ThrowError(ex.ToString & " :: DocumentAccount.GetdocumentDataObject")
                    Return Nothing
                End Try
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Counts documents that pass the given filters. A zero store, pos, salesman or shift, or a
    ''' disabled date range, means no filter on that column, and the date range is inclusive at both
    ''' ends. serial&lt;&gt;0 gives the WHERE clause a first condition so each filter can be
    ''' appended with and. On failure the result is Nothing, which becomes 0 as an Integer, so 0 can
    ''' also mean the count failed.
    ''' </summary>
    Public Shared Function CountDocuments(ByVal _DateInterval As ObjRangeFilter, ByVal _Store As Integer, ByVal _POS As Integer, ByVal _SalesMan As Integer, ByVal _Shift As Integer) As Integer
        Using CN As New SqlConnection(StartupRoutines.DB.ExposeDbCnString(1234))
            Try
                Dim SQlCmd As New Text.StringBuilder("select count(*) from documents where serial <>0")
                With SQlCmd
                    If _DateInterval.Enabled Then
                        ' The range bounds are converted to integers before being written into the
                        ' SQL text; for bounds 45000 and 45030 the clause reads movedate between
                        ' 45000 and 45030.
                        .Append(" and movedate between " & Convert.ToInt32(_DateInterval.FromValue) & " and " & Convert.ToInt32(_DateInterval.ToValue))
                    End If
                    If Not _Store = 0 Then .Append(" and store=" & _Store)
                    If Not _POS = 0 Then .Append(" and pos=" & _POS)
                    If Not _SalesMan = 0 Then .Append(" and salesman=" & _SalesMan)
                    If Not _Shift = 0 Then .Append(" and shift=" & _Shift)
                End With
                Using CMD As New SqlCommand(SQlCmd.ToString, CN)
                    CN.Open()
                    Dim res As Integer = CMD.ExecuteScalar
                    CN.Close()
                    Return res
                End Using
            Catch ex As Exception
                LogError(ex.ToString & " :: @DocumentAccount.CountDocuments")
                Return Nothing
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Chooses the column that GetLastDocumentsListingDataTable sorts on; the direction is always
    ''' descending.
    ''' </summary>
    Public Enum EnumDocSortOrder
        ByDate
        Bycode
        BySerial
    End Enum
    ''' <summary>
    ''' Returns code, serial and movedate of the newest LastN documents of one type, optionally for
    ''' a single side, ranked by the chosen column in descending order. With LastN 5 and ByDate it
    ''' gives the five latest dates; LastN 0 gives no rows. A SideCode of 0 or less drops the side
    ''' filter. On failure the result is Nothing.
    ''' </summary>
    Public Shared Function GetLastDocumentsListingDataTable(ByVal DocType As SystemEnums.EnumDocTypes, ByVal SideCode As Integer, ByVal LastN As Integer, ByVal DescSortOrder As EnumDocSortOrder) As DataTable
        Dim dt As New DataTable("d")
        Using CN As New SqlConnection(StartupRoutines.DB.ExposeDbCnString(1234))
            Try
                Dim OrderBy As String = ""
                Select Case DescSortOrder
                    Case EnumDocSortOrder.Bycode
                        OrderBy = "code"
                    Case EnumDocSortOrder.ByDate
                        OrderBy = "movedate"
                    Case EnumDocSortOrder.BySerial
                        OrderBy = "serial"
                End Select
                ' The sidecode placeholder and its parameter are both added only when SideCode is
                ' above 0, so the SQL text and the parameter list always match.
                Using da As New SqlDataAdapter("select top " & LastN & " code,serial,movedate from documents where doctype=@doctype" & IIf(SideCode > 0, " and sidecode=@sidecode", "") & " order by " & OrderBy & " desc", CN)
                    With da.SelectCommand.Parameters
                        .AddWithValue("@doctype", DocType)
                        If SideCode > 0 Then .AddWithValue("@sidecode", SideCode)
                    End With
                    da.Fill(dt)
                    Return dt
                End Using
            Catch ex As Exception
                LogError(ex.ToString & " :: documentaccount.GetLastDocumentsListingDataTable")
                Return Nothing
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Lists code, serial and movedate of all documents of one type, ordered by code ascending,
    ''' with optional side, inclusive code range and base-document filters. The base-document filter
    ''' applies only when the optional value is enabled, so a base of 0 can still be filtered on
    ''' explicitly. On failure the result is Nothing.
    ''' </summary>
    Public Shared Function GetDocumentsListingDataTable(ByVal DocType As SystemEnums.EnumDocTypes, ByVal SideCode As Integer, ByVal DocumentCode As ObjRangeFilter, ByVal _BaseDocument As SoftexEngine.OptionalParameters.OptionalInteger) As DataTable
        Dim dt As New DataTable("d")
        Using CN As New SqlConnection(StartupRoutines.DB.ExposeDbCnString(1234))
            Try
                Using Da As New SqlDataAdapter("select code,serial,movedate from documents where doctype=@doctype" & IIf(SideCode > 0, " and sidecode=@sidecode", "") & IIf(DocumentCode.Enabled, " and code between " & Convert.ToInt32(DocumentCode.FromValue) & " and " & Convert.ToInt32(DocumentCode.ToValue), "") & IIf(_BaseDocument.Enabled, " and basedocument=" & _BaseDocument.Value, "") & " order by code", CN)
                    With Da.SelectCommand.Parameters
                        .AddWithValue("@doctype", DocType)
                        If SideCode > 0 Then .AddWithValue("@sidecode", SideCode)
                    End With
                    Da.Fill(dt)
                    Return dt
                End Using
            Catch ex As Exception
                LogError(ex.ToString & " :: documentaccount.GetLastDocumentsListingDataTable")
                Return Nothing
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns every docremarks column for all remarks attached to one document serial; Nothing on
    ''' failure.
    ''' </summary>
    Public Shared Function GetDocRemarksDataTable(ByVal DocSerial As Integer) As DataTable
        Dim dt As New DataTable("d")
        Using CN As New SqlConnection(StartupRoutines.DB.ExposeDbCnString(1234))
            Try
                Using da As New SqlDataAdapter("select * from docremarks where document=@document", CN)
                    da.SelectCommand.Parameters.AddWithValue("@document", DocSerial)
                    da.Fill(dt)
                    Return dt
                End Using
            Catch ex As Exception
                LogError(ex.ToString & " :: Documentaccount.GetDocRemarksDataTable")
                Return Nothing
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Looks a remark up by its own serial, not by the document. When none matches, the object
    ''' keeps serial 0 and empty details; on failure the result is Nothing.
    ''' </summary>
    Public Shared Function GetDocRemarksObject(ByVal Serial As Integer) As ObjDocRemarks
        Dim dr As New ObjDocRemarks
        Using CN As New SqlConnection(StartupRoutines.DB.ExposeDbCnString(1234))
            Using cmd As New SqlCommand("select document,scode,details from DocRemarks where serial=@serial", CN)
                cmd.Parameters.AddWithValue("@serial", Serial)
                Try
                    CN.Open()
                    Dim rdr As SqlDataReader = cmd.ExecuteReader
                    If rdr.Read Then
                        dr.serial = Serial
                        dr.document = rdr("document")
                        dr.scode = rdr("scode")
                        dr.details = rdr("details")
                    End If
                    rdr.Close()
                    rdr = Nothing
                    CN.Close()
                    Return dr
                Catch ex As Exception
                    LogError(ex.ToString)
                    Return Nothing
                End Try
            End Using
        End Using
    End Function

    Public Shared Function AddEditDocRemarksRecord(ByRef serial As Integer, ByVal document As Integer, ByVal scode As Integer, ByVal details As String) As Boolean
        Using CN As New SqlConnection(StartupRoutines.DB.ExposeDbCnString(1234))
            Using cmd As SqlCommand = StartupRoutines.DB.GetCommand("AddDocRemark", CN, False, True, False, False)
                With cmd.Parameters
                    .AddWithValue("@document", document)
                    .AddWithValue("@scode", scode)
                    .AddWithValue("@details", details)
                    .AddWithValue("@serial", serial)
                End With

                Try
                    CN.Open()
                    cmd.ExecuteNonQuery()
                    CN.Close()

                    If serial = 0 Then
                        serial = cmd.Parameters("@newcode").Value
                        SoftexEngine.Softex_Library_Variables_and_Routines.Startx = serial
                    End If

                    Return True
                Catch ex As Exception
                    LogError(ex.ToString)
                    Return False
                End Try
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Deletes a remark by its serial and reports True whenever the command runs, even if no row
    ''' matched.
    ''' </summary>
    Public Shared Function DeleteDocRemarksRecord(ByVal serial As Integer) As Boolean
        Using CN As New SqlConnection(StartupRoutines.DB.ExposeDbCnString(1234))
            Using cmd As New SqlCommand("delete from docremarks where serial=@serial", CN)
                cmd.Parameters.AddWithValue("@serial", serial)
                Try
                    CN.Open()
                    cmd.ExecuteNonQuery()
                    CN.Close()
                    Return True
                Catch ex As Exception
                    LogError(ex.ToString)
                    Return False
                End Try
            End Using
        End Using
    End Function

#Region "Sales / Purchasing Order Status"
    ''' <summary>
    ''' Reports each sales order line with its ordered quantity and optional date, client, price,
    ''' order code, delivered and invoiced columns. Delivered is the net quantity out on delivery,
    ''' invoice and inner sales documents whose base document is the order; invoiced counts only
    ''' quantity out on invoice and inner sales documents. Both are totals for the line's item. When
    ''' an item appears on more than one line of the same order, those totals are spread over the
    ''' lines as shown below. Returns Nothing after logging on failure.
    ''' </summary>
    Public Shared Function GetSalesOrderSituation(ByVal _ShowDocDates As Boolean, ByVal _ShowClient As Boolean, ByVal _ShowPrice As Boolean, ByVal _ShowDelivered As Boolean, ByVal _ShowInvoiced As Boolean, ByVal _ShowSalesOrderCode As Boolean, ByVal _DocSerial As Integer, ByVal _ItemCode As Integer, ByVal _ClientCode As Integer, ByVal _DocDate As ObjRangeFilter, ByVal _DocCode As ObjRangeFilter, ByVal _SalesMan As Integer, ByVal _ShowAllSalesManSubAccounts As Boolean) As DataTable
        Using CN As New SqlConnection(StartupRoutines.DB.ExposeDbCnString(1234))
            Try
                Dim CMD As New Text.StringBuilder("select docs.itemcode,docs.qty")

                With CMD
                    If _ShowDocDates Then .Append(",documents.movedate")
                    If _ShowClient Then .Append(",documents.sidecode")
                    If _ShowPrice Then .Append(",docs.price")
                    If _ShowSalesOrderCode Then .Append(",documents.code")
                    ' The subquery totals per order and item, not per line, so two lines for the
                    ' same item on one order both receive the full total; the step after the fill
                    ' corrects this.
                    If _ShowDelivered Then .Append(",(select isnull(SUM(qtyout-qtyin),0) from itemmoves i inner join documents d on d.serial=i.document where d.basedocument=docs.document and d.doctype in (" & SystemEnums.EnumDocTypes.Sales_Delivery & "," & SystemEnums.EnumDocTypes.Sales_Invoice & "," & SystemEnums.EnumDocTypes.Inner_Sales & ") and i.itemcode=docs.itemcode) as delivered")
                    If _ShowInvoiced Then .Append(",(select isnull(SUM(qtyout),0) from itemmoves i inner join documents d on d.serial=i.document where d.basedocument=docs.document and d.doctype in (" & SystemEnums.EnumDocTypes.Sales_Invoice & "," & SystemEnums.EnumDocTypes.Inner_Sales & ") and i.itemcode=docs.itemcode) as invoiced")

                    .Append(" from docs inner join documents on documents.serial=docs.document where documents.doctype=" & SystemEnums.EnumDocTypes.Sales_Order)

                    ' Zero or negative values for the document, item, salesman and client mean no
                    ' filter.
                    If _DocSerial > 0 Then .Append(" and docs.document=" & _DocSerial)
                    If _ItemCode > 0 Then .Append(" and docs.itemcode=" & _ItemCode)
                    If _SalesMan > 0 Then
                        If _ShowAllSalesManSubAccounts Then
                            ' With sub-accounts, every salesman whose treecode starts with the
                            ' chosen one's treecode is included, so treecode 01 also brings in
                            ' 0102 and 010203.
                            .Append(" and documents.salesman in (Select serial from salesmen where treecode like (select treecode from salesmen where serial=" & _SalesMan & ") + '%')")
                        Else
                            .Append(" and documents.salesman=" & _SalesMan)
                        End If
                    End If
                    If _ClientCode > 0 Then .Append(" and documents.sidecode=" & _ClientCode)
                    If _DocDate.Enabled Then .Append(" and documents.movedate between " & Convert.ToInt32(_DocDate.FromValue) & " and " & Convert.ToInt32(_DocDate.ToValue))
                    If _DocCode.Enabled Then .Append(" and documents.code between " & Convert.ToInt32(_DocCode.FromValue) & " and " & Convert.ToInt32(_DocCode.ToValue))

                    .Append(" order by documents.movedate,docs.serial")
                End With
                Using da As New SqlDataAdapter(CMD.ToString, CN)
                    Dim dt As New DataTable("d") : da.Fill(dt)
                    If _ShowDelivered Or _ShowInvoiced Then
                        'Alter the table to apply FIFO Logic
                        Dim dc As DataColumn = dt.Columns.Add("uid", GetType(String))
                        For Each r As DataRow In dt.Rows
                            r("uid") = r("itemcode") & "-" & r("code")
                        Next
                        dt.AcceptChanges()
                        ' If the distinct key count equals the row count, no item repeats within
                        ' an order and the queried totals are kept as they are.
                        Dim dtUnique As DataTable = GetUniqueTable(dt, "uid")
                        If Not dtUnique.Rows.Count = dt.Rows.Count Then
                            For Each r As DataRow In dtUnique.Rows
                                Dim suuid As String = r(0)
                                ' Rows for one order and item, sorted by quantity ascending, so
                                ' smaller lines are filled first.
                                Using dv As New DataView(dt, "uid='" & suuid & "'", "qty", DataViewRowState.CurrentRows)
                                    Dim DeliveredQTy, InvoicedQty As Decimal
                                    ' Every duplicate row carries the same total, so the average
                                    ' returns that total once; a sum would multiply it by the
                                    ' number of lines.
                                    If _ShowDelivered Then DeliveredQTy = CDec(dt.Compute("avg(delivered)", "uid='" & suuid & "'")) Else DeliveredQTy = 0D
                                    If _ShowInvoiced Then InvoicedQty = CDec(dt.Compute("avg(invoiced)", "uid='" & suuid & "'")) Else InvoicedQty = 0D
                                    For Each dvr As DataRowView In dv
                                        If _ShowDelivered Then dvr("delivered") = 0
                                        If _ShowInvoiced Then dvr("invoiced") = 0
                                    Next
                                    ' Fills lines in order until the total runs out and puts any
                                    ' excess on the last line. Lines of 4 and 10 with 15 delivered
                                    ' get 4 and 11; with 6 delivered they get 4 and 2; with 0
                                    ' delivered both stay 0.
                                    For i As Integer = 0 To dv.Count - 1
                                        Dim rr As DataRowView = dv(i)
                                        If DeliveredQTy > 0 Then
                                            If rr("qty") <= DeliveredQTy Then
                                                rr("delivered") = rr("qty")
                                                DeliveredQTy -= rr("qty")
                                            Else
                                                rr("delivered") = DeliveredQTy
                                                DeliveredQTy = 0D
                                            End If
                                            ' Any quantity beyond what was ordered is added to the
                                            ' last, largest line, so the full delivered amount
                                            ' still appears.
                                            If i = dv.Count - 1 Then
                                                If DeliveredQTy > 0 Then
                                                    rr("delivered") += DeliveredQTy
                                                    DeliveredQTy = 0D
                                                End If
                                            End If
                                        End If
                                        If InvoicedQty > 0 Then
                                            If rr("qty") <= InvoicedQty Then
                                                rr("invoiced") = rr("qty")
                                                InvoicedQty -= rr("qty")
                                            Else
                                                rr("invoiced") = InvoicedQty
                                                InvoicedQty = 0D
                                            End If
                                            If i = dv.Count - 1 Then
                                                If InvoicedQty > 0 Then
                                                    rr("invoiced") += InvoicedQty
                                                    InvoicedQty = 0D
                                                End If
                                            End If

                                        End If
                                    Next
                                End Using
                            Next
                            ' Commits the edits inside the DataTable so it is returned with no
                            ' pending row changes.
                            dt.AcceptChanges()
                        End If
                        dc = Nothing
                    End If
                    Return dt

                End Using
            Catch ex As Exception
                LogError(ex.ToString & " @@ MC_shared.DocumentAccount.GetSalesOrderSituation")
                Return Nothing
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Purchasing counterpart of GetSalesOrderSituation, with the same columns and filters but no
    ''' salesman filter. Delivered is the net quantity in on purchase delivery, purchase invoice and
    ''' inner purchases documents based on the order, and invoiced is the quantity in on purchase
    ''' invoice and inner purchases documents. The same order code requirement and the same line
    ''' allocation apply.
    ''' </summary>
    Public Shared Function GetPurchasingOrderSituation(ByVal _ShowDocDates As Boolean, ByVal _ShowSupplier As Boolean, ByVal _ShowPrice As Boolean, ByVal _ShowDelivered As Boolean, ByVal _ShowInvoiced As Boolean, ByVal _ShowPurchaseOrderCode As Boolean, ByVal _DocSerial As Integer, ByVal _ItemCode As Integer, ByVal _SupplierCode As Integer, ByVal _DocDate As ObjRangeFilter, ByVal _DocCode As ObjRangeFilter) As DataTable
        Using CN As New SqlConnection(StartupRoutines.DB.ExposeDbCnString(1234))
            Try
                Dim CMD As New Text.StringBuilder("select docs.itemcode,docs.qty")

                With CMD
                    If _ShowDocDates Then .Append(",documents.movedate")
                    If _ShowSupplier Then .Append(",documents.sidecode")
                    If _ShowPrice Then .Append(",docs.price")
                    If _ShowPurchaseOrderCode Then .Append(",documents.code")
                    If _ShowDelivered Then .Append(",(select isnull(SUM(qtyin-qtyout),0) from itemmoves i inner join documents d on d.serial=i.document where d.basedocument=docs.document and d.doctype in (" & SystemEnums.EnumDocTypes.Purchase_Delivery & "," & SystemEnums.EnumDocTypes.Purchase_Invoice & "," & SystemEnums.EnumDocTypes.Inner_Purchases & ") and i.itemcode=docs.itemcode) as delivered")
                    If _ShowInvoiced Then .Append(",(select isnull(SUM(qtyin),0) from itemmoves i inner join documents d on d.serial=i.document where d.basedocument=docs.document and d.doctype in (" & SystemEnums.EnumDocTypes.Purchase_Invoice & "," & SystemEnums.EnumDocTypes.Inner_Purchases & ") and i.itemcode=docs.itemcode) as invoiced")

                    .Append(" from docs inner join documents on documents.serial=docs.document where documents.doctype=" & SystemEnums.EnumDocTypes.Purchasing_Order)

                    If _DocSerial > 0 Then .Append(" and docs.document=" & _DocSerial)
                    If _ItemCode > 0 Then .Append(" and docs.itemcode=" & _ItemCode)
                    If _SupplierCode > 0 Then .Append(" and documents.sidecode=" & _SupplierCode)
                    If _DocDate.Enabled Then .Append(" and documents.movedate between " & Convert.ToInt32(_DocDate.FromValue) & " and " & Convert.ToInt32(_DocDate.ToValue))
                    If _DocCode.Enabled Then .Append(" and documents.code between " & Convert.ToInt32(_DocCode.FromValue) & " and " & Convert.ToInt32(_DocCode.ToValue))

                    .Append(" order by documents.movedate,docs.serial")
                End With
                Using da As New SqlDataAdapter(CMD.ToString, CN)
                    Dim dt As New DataTable("d") : da.Fill(dt)
                    If _ShowDelivered Or _ShowInvoiced Then
                        'Alter the table to apply FIFO Logic
                        Dim dc As DataColumn = dt.Columns.Add("uid", GetType(String))
                        For Each r As DataRow In dt.Rows
                            r("uid") = r("itemcode") & "-" & r("code")
                        Next
                        dt.AcceptChanges()
                        ' Same allocation as in the sales version: repeated items within one order
                        ' share the totals, the smallest lines are filled first and any excess
                        ' goes on the last line.
                        Dim dtUnique As DataTable = GetUniqueTable(dt, "uid")
                        If Not dtUnique.Rows.Count = dt.Rows.Count Then
                            For Each r As DataRow In dtUnique.Rows
                                Dim suuid As String = r(0)
                                Using dv As New DataView(dt, "uid='" & suuid & "'", "qty", DataViewRowState.CurrentRows)
                                    Dim DeliveredQTy, InvoicedQty As Decimal
                                    If _ShowDelivered Then DeliveredQTy = CDec(dt.Compute("avg(delivered)", "uid='" & suuid & "'")) Else DeliveredQTy = 0D
                                    If _ShowInvoiced Then InvoicedQty = CDec(dt.Compute("avg(invoiced)", "uid='" & suuid & "'")) Else InvoicedQty = 0D
                                    For Each dvr As DataRowView In dv
                                        If _ShowDelivered Then dvr("delivered") = 0
                                        If _ShowInvoiced Then dvr("invoiced") = 0
                                    Next
                                    ' Lines of 3 and 7 with 12 received get 3 and 9; with 2
                                    ' received they get 2 and 0.
                                    For i As Integer = 0 To dv.Count - 1
                                        Dim rr As DataRowView = dv(i)
                                        If DeliveredQTy > 0 Then
                                            If rr("qty") <= DeliveredQTy Then
                                                rr("delivered") = rr("qty")
                                                DeliveredQTy -= rr("qty")
                                            Else
                                                rr("delivered") = DeliveredQTy
                                                DeliveredQTy = 0D
                                            End If
                                            If i = dv.Count - 1 Then
                                                If DeliveredQTy > 0 Then
                                                    rr("delivered") += DeliveredQTy
                                                    DeliveredQTy = 0D
                                                End If
                                            End If
                                        End If
                                        If InvoicedQty > 0 Then
                                            If rr("qty") <= InvoicedQty Then
                                                rr("invoiced") = rr("qty")
                                                InvoicedQty -= rr("qty")
                                            Else
                                                rr("invoiced") = InvoicedQty
                                                InvoicedQty = 0D
                                            End If
                                            If i = dv.Count - 1 Then
                                                If InvoicedQty > 0 Then
                                                    rr("invoiced") += InvoicedQty
                                                    InvoicedQty = 0D
                                                End If
                                            End If

                                        End If
                                    Next
                                End Using
                            Next
                            dt.AcceptChanges()
                        End If
                        dc = Nothing
                    End If
                    Return dt

                End Using
            Catch ex As Exception
                LogError(ex.ToString & " @@ MC_shared.DocumentAccount.GetPurchasingOrderSituation")
                Return Nothing
            End Try
        End Using
    End Function
#End Region
#Region "Inner Transfer Approval"
    ''' <summary>
    ''' Approves an inner transfer into _ToStore. It reads the document's lines through
    ''' Docs_View_DAO. Then, in one transaction, it deletes the document's item moves that have
    ''' qtyin not 0 and qtyout 0, and writes one move per line into _ToStore through
    ''' ItemAccount.AddItemMoveInTrans. A document with no lines is logged and returns False; any
    ''' failure rolls back, is logged and returns False.
    ''' </summary>
    Public Shared Function ApproveInnerTransferDocument(ByVal _DocSerial As Integer, ByVal _ToStore As Integer, ByVal _ApprovingScode As Integer) As Boolean
        Using CN As New SqlConnection(StartupRoutines.DB.ExposeDbCnString(1234))
            Using docsDao As New Docs_View_DAO(StartupRoutines.DB.ExposeDbCnString(1234), StartupRoutines.DB.GetDBName)
                Dim DbTrans As SqlTransaction = Nothing
                Try
                    Dim ListOfColumnsToRead As New List(Of Docs_View_DAO.EnumColumns)
                    Dim ListOfCriteria As New List(Of Docs_View_DAO.Criteria)
                    With ListOfColumnsToRead
                        .Add(Docs_View_DAO.EnumColumns.Batchno)
                        .Add(Docs_View_DAO.EnumColumns.Itemcode)
                        .Add(Docs_View_DAO.EnumColumns.Movedate)
                        .Add(Docs_View_DAO.EnumColumns.Packcode)
                        .Add(Docs_View_DAO.EnumColumns.Packsize)
                        .Add(Docs_View_DAO.EnumColumns.Price)
                        .Add(Docs_View_DAO.EnumColumns.Qty)
                        .Add(Docs_View_DAO.EnumColumns.Qty2)
                        .Add(Docs_View_DAO.EnumColumns.Remarks)
                        .Add(Docs_View_DAO.EnumColumns.Movetext)
                        .Add(Docs_View_DAO.EnumColumns.Worker)
                        .Add(Docs_View_DAO.EnumColumns.Salestaxes)
                        .Add(Docs_View_DAO.EnumColumns.C1)
                        .Add(Docs_View_DAO.EnumColumns.C2)
                    End With
                    With ListOfCriteria
                        .Add(New Docs_View_DAO.Criteria(Docs_View_DAO.EnumColumns.Document, SoftexDAO.EnumDataType.Int, _DocSerial, SoftexDAO.EnumOperation.Equal, SoftexDAO.EnumCondition_And_Or.And_, SoftexDAO.EnumConditionPosition.NoBrackets, SoftexDAO.EnumCondition_And_Or.And_))
                    End With
                    Dim ListOfDocsItems As List(Of Docs_View_DAO.Docs_ViewInfo) = docsDao.GetListDataObj(ListOfColumnsToRead, ListOfCriteria, Nothing, 0, Nothing, Nothing)

                    If ListOfDocsItems.Count > 0 Then
                        ' The connection and transaction are opened only once lines are known to
                        ' exist, so a document without lines never starts a transaction.
                        CN.Open()
                        DbTrans = CN.BeginTransaction
                        Using itmDao As New ItemMoves_DAO(StartupRoutines.DB.ExposeDbCnString(1234), StartupRoutines.DB.GetDBName)
                            Dim ListOfCriteria_ As New List(Of ItemMoves_DAO.Criteria)
                            With ListOfCriteria_
                                .Add(New ItemMoves_DAO.Criteria(ItemMoves_DAO.EnumColumns.Document, SoftexDAO.EnumDataType.Int, _DocSerial, SoftexDAO.EnumOperation.Equal, SoftexDAO.EnumCondition_And_Or.And_, SoftexDAO.EnumConditionPosition.NoBrackets, SoftexDAO.EnumCondition_And_Or.And_))
                                .Add(New ItemMoves_DAO.Criteria(ItemMoves_DAO.EnumColumns.Qtyin, SoftexDAO.EnumDataType.Dec, 0, SoftexDAO.EnumOperation.NotEqual, SoftexDAO.EnumCondition_And_Or.And_, SoftexDAO.EnumConditionPosition.NoBrackets, SoftexDAO.EnumCondition_And_Or.And_))
                                .Add(New ItemMoves_DAO.Criteria(ItemMoves_DAO.EnumColumns.Qtyout, SoftexDAO.EnumDataType.Dec, 0, SoftexDAO.EnumOperation.Equal, SoftexDAO.EnumCondition_And_Or.And_, SoftexDAO.EnumConditionPosition.NoBrackets, SoftexDAO.EnumCondition_And_Or.And_))
                            End With
                            ' Deletion criteria: this document, qtyin not 0 and qtyout 0, run
                            ' inside DbTrans.
                            itmDao.DeleteSomeItems(ListOfCriteria_, DbTrans)
                        End Using

                        ' The remark is written through AddEditDocRemarksRecord on its own
                        ' connection, outside DbTrans, so a later rollback does not undo it.
                        If Not MC_Shared.DocumentAccount_Base.AddEditDocRemarksRecord(0, _DocSerial, _ApprovingScode, "تمت الموافقة على مستند التحويل") Then
                            Throw New Exception("Internal Error while Adding Document Remarks @ DocumentAccount.AddEditDocRemarksRecord , Returned False")
                        End If

                        For Each row As Docs_View_DAO.Docs_ViewInfo In ListOfDocsItems
                            ' Each line is written on CN and DbTrans with the transfer's serial,
                            ' item, date, quantity, price, batch, pack, worker and C1/C2 values,
                            ' the target store and the inner transfer type.
                            ItemAccount.AddItemMoveInTrans(row.Itemcode, row.Movedate, _ToStore, row.Qty, 0D, row.Price, _DocSerial, 0, SystemEnums.EnumDocTypes.Inner_Transfer, row.Salestaxes, row.Movetext, 0D, row.Batchno, 0D, 0D, row.Remarks, row.Qty2, 0D, CN, DbTrans, 0, row.Packsize, row.Packcode, row.Worker, 0, 0, 0, row.C1, row.C2, "", "", "")
                        Next
                        DbTrans.Commit()
                        CN.Close()
                        Return True
                    Else
                        LogError("Unable to locate Detailed [Docs] items for Inner Transfer Document to Be Approved")
                        Return False
                    End If
                Catch ex As Exception
                    ' DbTrans is Nothing when the failure came before the transaction started, and
                    ' the rollback is skipped in that case.
                    If Not IsNothing(DbTrans) Then DbTrans.Rollback()
                    LogError(ex.ToString & " :: @DocumentAccount.ApproveInnerTransferDocument")
                    Return False
                End Try
            End Using
        End Using
    End Function
    ''' <summary>
    ''' Reverses an approval. In one transaction it deletes this document's rows in _ToStore that
    ''' have qtyin not 0 and qtyout 0, then adds a remark through AddEditDocRemarksRecord on its own
    ''' connection. It returns True even when there was nothing to delete; failures roll back, are
    ''' logged and return False.
    ''' </summary>
    Public Shared Function DisApproveInnerTransferDocument(ByVal _DocSerial As Integer, ByVal _ToStore As Integer, ByVal _Scode As Integer) As Boolean
        Using CN As New SqlConnection(StartupRoutines.DB.ExposeDbCnString(1234))
            Using dao As New Docs_View_DAO(StartupRoutines.DB.ExposeDbCnString(1234), StartupRoutines.DB.GetDBName)
                Dim DbTrans As SqlTransaction = Nothing
                Try
                    CN.Open()
                    DbTrans = CN.BeginTransaction
                    Dim ListOfCriteria_ As List(Of ItemMoves_DAO.Criteria)
                    Using itmDao As New ItemMoves_DAO(StartupRoutines.DB.ExposeDbCnString(1234), StartupRoutines.DB.GetDBName)
                        ListOfCriteria_ = New List(Of ItemMoves_DAO.Criteria)
                        With ListOfCriteria_
                            .Add(New ItemMoves_DAO.Criteria(ItemMoves_DAO.EnumColumns.Document, SoftexDAO.EnumDataType.Int, _DocSerial, SoftexDAO.EnumOperation.Equal, SoftexDAO.EnumCondition_And_Or.And_, SoftexDAO.EnumConditionPosition.NoBrackets, SoftexDAO.EnumCondition_And_Or.And_))
                            .Add(New ItemMoves_DAO.Criteria(ItemMoves_DAO.EnumColumns.Qtyin, SoftexDAO.EnumDataType.Dec, 0, SoftexDAO.EnumOperation.NotEqual, SoftexDAO.EnumCondition_And_Or.And_, SoftexDAO.EnumConditionPosition.NoBrackets, SoftexDAO.EnumCondition_And_Or.And_))
                            .Add(New ItemMoves_DAO.Criteria(ItemMoves_DAO.EnumColumns.Qtyout, SoftexDAO.EnumDataType.Dec, 0, SoftexDAO.EnumOperation.Equal, SoftexDAO.EnumCondition_And_Or.And_, SoftexDAO.EnumConditionPosition.NoBrackets, SoftexDAO.EnumCondition_And_Or.And_))
                            .Add(New ItemMoves_DAO.Criteria(ItemMoves_DAO.EnumColumns.Store, SoftexDAO.EnumDataType.Int, _ToStore, SoftexDAO.EnumOperation.Equal, SoftexDAO.EnumCondition_And_Or.And_, SoftexDAO.EnumConditionPosition.NoBrackets, SoftexDAO.EnumCondition_And_Or.And_))
                        End With
                        itmDao.DeleteSomeItems(ListOfCriteria_, DbTrans)
                    End Using
                    If Not MC_Shared.DocumentAccount_Base.AddEditDocRemarksRecord(0, _DocSerial, _Scode, "تم إلغاء الموافقة على مستند التحويل") Then
                        Throw New Exception("Internal Error while Adding Document Remarks @ DocumentAccount.AddEditDocRemarksRecord , Returned False")
                    End If
                    DbTrans.Commit()
                    CN.Close()
                    Return True
                Catch ex As Exception
                    If Not IsNothing(DbTrans) Then DbTrans.Rollback()
                    LogError(ex.ToString & " :: @DocumentAccount.DisApproveInnerTransferDocument")
                    Return False
                End Try
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Treats a document as approved when its itemmoves net to zero, out minus in. A transfer with
    ''' 10 out and 10 in gives 0 and True; 10 out and nothing in gives 10 and False; a document with
    ''' no item moves also gives 0 and True. Errors are caught, logged and reported as False.
    ''' </summary>
    Public Shared Function IsDocument_Approved_NoExceptionHandling(ByVal _DocSerial As Integer) As Boolean
        Using CN As New SqlConnection(StartupRoutines.DB.ExposeDbCnString(1234))
            Using cmd As New SqlCommand(" select isnull(SUM(qtyout-qtyin),0) as PendingApproval from itemmoves where document=@docserial", CN)
                cmd.Parameters.AddWithValue("@docserial", _DocSerial)
                Try
                    CN.Open()
                    Dim Res As Boolean
                    If cmd.ExecuteScalar = 0 Then Res = True Else Res = False
                    CN.Close()
                    Return Res
                Catch ex As Exception
                    LogError(ex.ToString & " :: @DocumentAccount.IsDocument_Approved_NoExceptionHandling , Temporarily was created inside ReportDB till moving to MC_shared.DocumentAccount")
                    Return False
                End Try
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Lists inner transfers for approval in one branch, with the receiving store as tostore, the
    ''' sending store as fromstore, the line count and the pending quantity. The inner query names
    ''' ItemsCount and PendingApproval so the outer WHERE can filter on them. Transfers without
    ''' lines are dropped, and with ShowNonApprovedOnly_ only those with nonzero pending quantity
    ''' remain. Returns Nothing after logging on failure.
    ''' </summary>
    Public Shared Function GetInnerTransferDocumentsforApproval_DataTable(ByVal Branch_ As Integer, ByVal DateFilter_ As ObjRangeFilter, ByVal ShowNonApprovedOnly_ As Boolean, ByVal LimitResult_to_UserSpecificStore_ As Integer) As DataTable
        Using CN As New SqlConnection(StartupRoutines.DB.ExposeDbCnString(1234))
            Try
                Dim SQlCmd As New StringBuilder("select * from (select movedate,store as tostore,sidecode as fromstore,scode,servernow,code,serial,remarks,(select COUNT(*) from docs where document=documents.serial) as ItemsCount,(select isnull(SUM(qtyout-qtyin),0) from itemmoves where document=documents.serial) as PendingApproval from documents where doctype=@doctype) derivedtbl")
                With SQlCmd
                    ' Keeps only transfers whose receiving store belongs to the branch.
                    .Append(" where ItemsCount<>0 and tostore in (select serial from stores where branch=" & Branch_ & ")")
                    ' The parameter only switches this filter on; the store compared is
                    ' StartupRoutines.UserSpecificStore, not the parameter's value.
                    If LimitResult_to_UserSpecificStore_ > 0 Then .Append(" and tostore=" & StartupRoutines.UserSpecificStore)
                    If DateFilter_.Enabled Then
                        .Append(" and movedate between " & DateFilter_.FromValue & " and " & DateFilter_.ToValue)
                    End If
                    If ShowNonApprovedOnly_ Then .Append(" and PendingApproval<>0")
                End With
                Using da As New SqlDataAdapter(SQlCmd.ToString, CN)
                    da.SelectCommand.Parameters.AddWithValue("@doctype", SystemEnums.EnumDocTypes.Inner_Transfer)
                    Dim dt As New DataTable("d")
                    da.Fill(dt)
                    Return dt
                End Using
            Catch ex As Exception
                LogError(ex.ToString & ":: @DocumentAccount.GetInnerTransferDocumentsforApproval")
                Return Nothing
            End Try
        End Using
    End Function
#End Region


#Region "Detailed"
    ''' <summary>
    ''' Builds the document search grid. A fixed set of header columns is always returned, and each
    ''' Show flag adds its own column or computed column. Each filter is skipped when its value is 0
    ''' or its range is disabled, and DocType ShowAllFilter means any type. Rows are ordered by
    ''' code, and the adapter opens and closes its own connection from the connection string. On
    ''' failure ThrowError is called and the result is Nothing.
    ''' </summary>
    Public Shared Function GetDocumentsSearchDataTable(ByVal DocDateFilter As ObjRangeFilter, ByVal DocType As SystemEnums.EnumDocTypes, ByVal Scode As Integer, ByVal CodeFilter As ObjRangeFilter, ByVal DueDateFilter As ObjDateFilter, ByVal Pos As Integer, ByVal Shift As Integer, ByVal BaseDocument As Integer, ByVal SafeMove As Integer, ByVal DocClass As Integer, ByVal CoinFilter As ObjCoinFilter, ByVal SalesMan_ As Integer, ByVal Store As Integer, ByVal SideCode As Integer, ByVal ShowFinancialDetails As Boolean, ByVal ShowDocClass As Boolean, ByVal ShowSalesMan As Boolean, ByVal ShowPos As Boolean, ByVal ShowDueDate As Boolean, ByVal CC As Integer, ByVal Activity As Integer, ByVal ListOfDocTypes As List(Of Integer), ByVal ShowBaseDocumentSerial As Boolean, ByVal ShowBaseDocumentCode As Boolean, ByVal ShowSideCode As Boolean, ByVal ShowDocType As Boolean, ByVal ShowVisaDetails_ As Boolean, ByVal VisaType_ As Integer, ByVal ShowTransferApprovalStatus_ As Boolean, ByVal Branch_ As Integer, ByVal ShowProdOrderSerial As Boolean, ByVal ShowProdOrderCode As Boolean, ByVal ShowAllSalesMenSubAccounts_ As Boolean, ByVal ShowAllCCAndActivitiesSubAccounts_ As Boolean, ByVal ShowCCColumn_ As Boolean, ByVal ShowActivityColumn_ As Boolean, ByVal ListOfCustomFields_ As List(Of Integer), ByVal ShowVisaPayment_ As Boolean, ByVal ShowPosUnPaid_CreditSales_ As Boolean, ByVal ShowApprovalSequencesCountColumns_ As Boolean) As DataTable
        Dim SQlCmd As New Text.StringBuilder("Select coin,coinrate,hasmovement,servernow,scode,remarks,serial,code,movedate,amount,salestaxes,discount,additions,movetext,store")
        With SQlCmd
            If ShowVisaPayment_ Then .Append(",visapayment")
            If ShowPosUnPaid_CreditSales_ Then .Append(",PosUnPaid")
            If ShowDocClass Then .Append(",docclass")
            If ShowDocType Then .Append(",doctype")
            If ShowFinancialDetails Then .Append(",dbo.getinvoicepayment(serial) as payments,dbo.getinvoicetaxesdiscount(serial) as taxesdiscount,dbo.getinvoicereturn(serial) as [return],dbo.getinvoicediscount(serial) as Alloweddiscount")
            If ShowSideCode Then .Append(",sidecode")
            If ShowSalesMan Then .Append(",salesman")
            If ShowPos Then .Append(",pos")
            If ShowDueDate Then .Append(",duedate")
            If ShowBaseDocumentSerial Then .Append(",basedocument")
            ' The base document code is 0 when the row has no base document, otherwise it is the
            ' code of the documents row the base points to.
            If ShowBaseDocumentCode Then .Append(",case documents.basedocument when 0 then 0 else (select d.code from documents as d where d.serial=documents.basedocument) end as basedocumentcode")
            If ShowProdOrderSerial Then .Append(",basedocument as prodorder")
            ' Same lookup against ProdOrders, for documents whose base is a production order.
            If ShowProdOrderCode Then .Append(",case documents.basedocument when 0 then 0 else (select d.code from ProdOrders as d where d.serial=documents.basedocument) end as ProdOrderCode")
            If ShowVisaDetails_ Then .Append(",Visatype,Visano,Visacustomername,Visacommission")
            If ShowCCColumn_ Then .Append(",cc")
            If ShowActivityColumn_ Then .Append(",activity")
            If Not IsNothing(ListOfCustomFields_) Then
                For Each c As Integer In ListOfCustomFields_
                    ' One column per requested custom field, named customfield plus its number, so
                    ' field 3 becomes customfield3. A missing value gives null, and more than one
                    ' matching row makes the query fail.
                    .Append(",(select fieldvalue from customfields where customfield=" & c & " and entitytype=" & SystemEnums.EnumEntityType.Documents & " and sidecode=documents.serial) as customfield" & c)
                Next
            End If

            If ShowTransferApprovalStatus_ Then
                ' The same pending quantity that IsDocument_Approved_NoExceptionHandling tests:
                ' zero means the in and out moves balance.
                .Append(",(select isnull(SUM(itemmoves.qtyout-itemmoves.qtyin),0) from itemmoves where itemmoves.document=documents.serial) as PendingApproval")
            End If
            If ShowApprovalSequencesCountColumns_ Then
                ' Four counts of generic approval rows for the document (all, approved, rejected
                ' and pending), using the status values bound below: 0 pending, 1 approved, 2
                ' rejected.
                .Append(",(select count(*) from Tbl_GenericApprovals_Transactions where EntityID=@entityid and EntitySideCode=documents.doctype and recordid=documents.serial) as TotalApprovalsRequired")
                .Append(",(select count(*) from Tbl_GenericApprovals_Transactions where EntityID=@entityid and EntitySideCode=documents.doctype and recordid=documents.serial and approvalstatus=@approvedStatus) as TotalApproved ")
                .Append(",(select count(*) from Tbl_GenericApprovals_Transactions where EntityID=@entityid and EntitySideCode=documents.doctype and recordid=documents.serial and approvalstatus=@RejectedStatus) as TotalRejected")
                .Append(",(select count(*) from Tbl_GenericApprovals_Transactions where EntityID=@entityid and EntitySideCode=documents.doctype and recordid=documents.serial and approvalstatus=@PendingStatus) as TotalPending")
            End If
            ' serial<>0 starts the WHERE clause so every filter can be appended with and.
            .Append(" from documents where serial<>0")
            If DocDateFilter.Enabled Then .Append(" and movedate between " & Convert.ToInt32(DocDateFilter.FromValue) & " and " & Convert.ToInt32(DocDateFilter.ToValue))
            If Not DocType = SystemEnums.EnumDocTypes.ShowAllFilter Then .Append(" and doctype=" & DocType)
            If Not Scode = 0 Then .Append(" and scode=" & Scode)
            If CodeFilter.Enabled Then .Append(" and code between " & CodeFilter.FromValue & " and " & CodeFilter.ToValue)
            If DueDateFilter.Enabled Then .Append(" and duedate between " & DueDateFilter.FromDate & " and " & DueDateFilter.ToDate)
            If Not Pos = 0 Then .Append(" and pos=" & Pos)
            If Not Shift = 0 Then .Append(" and shift=" & Shift)
            If Not BaseDocument = 0 Then .Append(" and basedocument=" & BaseDocument)
            If Not SafeMove = 0 Then .Append(" and safemove=" & SafeMove)
            If Not DocClass = 0 Then .Append(" and docclass=" & DocClass)
            If CoinFilter.Enabled Then .Append(" and coin=" & CoinFilter.Coin)
            If Not SalesMan_ = 0 Then
                ' With sub-accounts, the salesman, cost center and activity filters match every
                ' record whose treecode begins with the chosen one's treecode.
                If ShowAllSalesMenSubAccounts_ Then
                    .Append(" and salesman in (Select serial from salesmen where treecode like (select treecode from salesmen where serial=" & SalesMan_ & ") + '%')")
                Else
                    .Append(" and salesman=" & SalesMan_)
                End If
            End If
            If Not Store = 0 Then .Append(" and store=" & Store)
            If Not SideCode = 0 Then .Append(" and sidecode=" & SideCode)
            If Not CC = 0 Then
                If ShowAllCCAndActivitiesSubAccounts_ Then
                    .Append(" and cc in (Select serial from entities where treecode like (select treecode from entities where serial=" & CC & ") + '%')")
                Else
                    .Append(" and cc=" & CC)
                End If
            End If
            If Not Activity = 0 Then
                If ShowAllCCAndActivitiesSubAccounts_ Then
                    .Append(" and activity in (Select serial from entities where treecode like (select treecode from entities where serial=" & Activity & ") + '%')")
                Else
                    .Append(" and activity=" & Activity)
                End If
            End If
            ' The list adds an IN filter on top of the single DocType filter, so both must match;
            ' a list of 1, 2 and 3 adds doctype in(1,2,3).
            If Not IsNothing(ListOfDocTypes) AndAlso ListOfDocTypes.Count > 0 Then
                .Append(" and doctype in(")
                Dim FirstTime As Boolean = True
                For Each DocTypeItem As Integer In ListOfDocTypes
                    ' The first item is written without a leading comma.
                    If FirstTime Then FirstTime = False Else .Append(",")
                    .Append(DocTypeItem)
                Next
                .Append(")")
            End If
            If Not VisaType_ = 0 Then .Append(" and visatype=" & VisaType_)
            ' For inner transfers the branch is matched on sidecode, the sending store; for every
            ' other type it is matched on store.
            If Not Branch_ = 0 Then
                Select Case DocType
                    Case SystemEnums.EnumDocTypes.Inner_Transfer
                        .Append(" and sidecode in (Select serial from stores where branch=" & Branch_ & ")")
                    Case Else
                        .Append(" and store in (Select serial from stores where branch=" & Branch_ & ")")
                End Select
            End If

            .Append(" order by code")
        End With
        Dim dt As New DataTable("d")
        Using da As New SqlDataAdapter(SQlCmd.ToString, SharedFunctions.GetConStr)
            Try
                With da.SelectCommand.Parameters
                    ' The four parameters are added only when the approval columns, which
                    ' reference them, are present in the text.
                    If ShowApprovalSequencesCountColumns_ Then
                        .AddWithValue("@pendingstatus", 0)
                        .AddWithValue("@approvedstatus", 1)
                        .AddWithValue("@rejectedstatus", 2)
                        .AddWithValue("@entityid", SystemEnums.EnumEntityType.Documents)
                    End If
                End With
                da.Fill(dt)
                Return dt
            Catch ex As Exception
                ThrowError(ex.ToString & " ::documentaccount.GetDocumentsSearchDataTable")
                Return Nothing
            End Try
        End Using
    End Function

    ''' <summary>
    ''' True when at least one document of the type has that code. There is no error handling here,
    ''' so connection or SQL errors reach the caller.
    ''' </summary>
    Public Shared Function CheckIfDocumentExists(ByVal DocType As SystemEnums.EnumDocTypes, ByVal Code As Integer) As Boolean
        Using CN As New SqlConnection(StartupRoutines.DB.ExposeDbCnString(1234))
            Using cmd As New SqlCommand("select count(*) from documents where doctype=" & DocType & " and code=" & Code, CN)
                CN.Open()
                Dim Res As Boolean
                If Val(cmd.ExecuteScalar) > 0 Then Res = True Else Res = False
                CN.Close()
                Return Res
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Returns the detail rows of this document. When the header has movement, rows come from
    ''' itemmoves, with qty equal to qtyin when in and out are equal and to their sum otherwise: 0
    ''' in and 7 out gives 7, and 5 and 5 gives 5. Otherwise rows come from docs. Optional flags add
    ''' remarks, discount columns and, for itemmoves only, the related item. Reading DocHeader here
    ''' fills its cache on first use.
    ''' </summary>
    Public Function GetDetailsRows(Optional ShowItemRemarks_ As Boolean = False, Optional ShowItemDiscountFields_ As Boolean = False, Optional ShowRelatedITemCode_ As Boolean = False) As DataTable
        Dim dt As New DataTable("d")
        Using CN As New SqlConnection(SharedFunctions.GetConStr)
            Try
                Dim CMD As New SqlCommand("", CN)
                With CMD
                    If Me.DocHeader.HasMovement Then
                        ' Outside stores sales invoices also return the raw qtyin and qtyout
                        ' columns.
                        .CommandText = "Select serial,c1,c2,itemcode,batchno,price,(case qtyin when qtyout then qtyin else qtyin+qtyout end) as qty,salestaxes,packsize,packcode" & IIf(ShowItemRemarks_, ",remarks", "") & IIf(Me.DocHeader.DocType = SystemEnums.EnumDocTypes.Outside_Stores_Sales_Invoice, ",qtyin,qtyout", "") & IIf(ShowItemDiscountFields_, ",discount,discountprecentage", "") & IIf(ShowRelatedITemCode_, ",relateditem", "") & " from itemmoves where document=@docserial"
                        Select Case Me.DocHeader.DocType
                            Case SystemEnums.EnumDocTypes.Inner_Transfer
                                ' Inner transfers keep only rows with qtyin 0, the outgoing side,
                                ' so an approved transfer does not list each item twice.
                                .CommandText &= " and qtyin=0"
                        End Select
                    Else
                        .CommandText = "Select serial,c1,c2,itemcode,batchno,price,qty,salestaxes,packsize,packcode" & IIf(ShowItemRemarks_, ",remarks", "") & IIf(ShowItemDiscountFields_, ",discount,discountprecentage", "") & " from docs where document=@docserial"
                    End If
                    .Parameters.AddWithValue("@docserial", Me.Serial)
                End With
                Using da As New SqlDataAdapter(CMD)
                    da.Fill(dt)
                End Using
            Catch ex As Exception
                ' On failure ThrowError is called, and whatever was filled, possibly an empty
                ' table, is still returned.
                ThrowError(ex.ToString)
            End Try
        End Using
        Return dt
    End Function

    ''' <summary>
    ''' Shows Quick ShortDocument Items List from Document , Optionally Can Specify Different Connection String to allow Usage by Clients
    ''' </summary>
    Public Function GetQuickShortDocItems(Optional ShowBatchNo_ As Boolean = False, Optional ShowDiscountFields_ As Boolean = False, Optional Show_C1C2_Columns_ As Boolean = False, Optional ShowItemFullDetailsWithName_ As Boolean = False, Optional OverrideConnectionString_ As String = "", Optional ShowStoreColumn_ As Boolean = False, Optional ShowOptionalColumns_ As Boolean = False) As DataTable
        Dim dt As New DataTable("d")
        Dim ConnStr As String = OverrideConnectionString_
        If ConnStr.Trim.Length = 0 Then
            ConnStr = GetConStr()
        End If
        Using CN As New SqlConnection(ConnStr)
            Try
                Using CMD As New SqlCommand("Select " & IIf(ShowOptionalColumns_, "im.OptionalValue1,im.OptionalValue2,im.OptionalValue3,", "") & IIf(ShowItemFullDetailsWithName_, "i.name as itemname,i.code as itemcodestr,", "") & "im.itemcode,im.price,(case im.qtyin when im.qtyout then im.qtyin else im.qtyin+im.qtyout end) as qty,im.qtyin,im.qtyout" & IIf(ShowStoreColumn_, ",im.store", "") & IIf(ShowDiscountFields_, ",im.discountprecentage,im.discount", "") & IIf(ShowBatchNo_, ",im.batchno", "") & IIf(Show_C1C2_Columns_, ",im.c1,im.c2", "") & " from itemmoves im inner join items i on i.serial=im.itemcode where im.document=@docserial", CN)
                    With CMD.Parameters
                        .AddWithValue("@docserial", Serial)
                    End With
                    Using da As New SqlDataAdapter(CMD)
                        da.Fill(dt)
                        If dt.Rows.Count = 0 Then
                            'There is Not qtyin/qtyout Records , Just Populate from docs
                            da.SelectCommand.CommandText = "Select " & IIf(ShowOptionalColumns_, "OptionalValue1,OptionalValue2,OptionalValue3,", "") & IIf(ShowItemFullDetailsWithName_, "i.name as itemname,i.code as itemcodestr,", "") & "im.itemcode,im.price,im.qty" & IIf(ShowDiscountFields_, ",im.discountprecentage,im.discount", "") & IIf(ShowStoreColumn_, ",0 as store", "") & IIf(ShowBatchNo_, ",im.batchno", "") & IIf(Show_C1C2_Columns_, ",im.c1,im.c2", "") & " from docs im inner join items i on i.serial=im.itemcode where im.document=@docserial"
                            da.Fill(dt)
                        End If
                        'Apply FIFO Logic to Avoid Duplicate Rows
                        If Not GetUniqueTable(dt, "itemcode").Rows.Count = dt.Rows.Count Then
                            ' Only inner transfers are reduced when an item repeats: the rows with
                            ' qtyin 0, the outgoing side, are kept in a new table built from the
                            ' filtered view, while other types keep their repeated rows. DocType
                            ' is read through the default connection, not
                            ' OverrideConnectionString_.
                            If DocType = SystemEnums.EnumDocTypes.Inner_Transfer Then
                                dt.DefaultView.RowFilter = "qtyin=0"
                                dt = dt.DefaultView.ToTable
                            End If
                        End If
                    End Using
                End Using
            Catch ex As Exception
                ' Errors go to ThrowError, and the table, possibly empty, is still returned.
                ThrowError(ex.ToString & " :: @ MC_shared.documentaccount.GetQuickShortDocItems")
            End Try
        End Using
        Return dt
    End Function


    ''' <summary>
    ''' Returns the item code and serial number text recorded for this document, optionally for one
    ''' item; a zero ItemCode returns all items. Failures are logged, and the table is returned as
    ''' far as it was filled.
    ''' </summary>
    Public Function GetDocumentSNs(Optional ByVal ItemCode As Integer = 0) As DataTable
        Dim dt As New DataTable("d")
        Using CN As New SqlConnection(StartupRoutines.DB.ExposeDbCnString(1234))
            Dim CMD As New SqlCommand("select itemcode,details from serialno where document=@document", CN)
            With CMD.Parameters
                .AddWithValue("@document", Me.Serial)
                If Not ItemCode = 0 Then CMD.CommandText &= " and itemcode=@itemcode" : .AddWithValue("Itemcode", ItemCode)
            End With
            Try
                Using Da As New SqlDataAdapter(CMD)
                    Da.Fill(dt)
                End Using
            Catch ex As Exception
                LogError(ex.ToString)
            End Try
        End Using
        Return dt
    End Function

    ''' <summary>
    ''' Client account moves tied to this invoice: its own moves and moves that name it as source
    ''' document, ordered by date then serial. Errors are logged, and the table is returned as far
    ''' as it was filled.
    ''' </summary>
    Public Function GetClientInvoicePaymentDetails() As DataTable
        Dim dt As New DataTable("d")
        Using CN As New SqlConnection(StartupRoutines.DB.ExposeDbCnString(1234))
            Try
                Using CMD As New SqlCommand("Select movedate,movetext,invoices,returned,payments,discount from cmoves where document=@serial or sourcedoc=@serial order by movedate,serial", CN)
                    CMD.Parameters.AddWithValue("@serial", Serial)
                    Using da As New SqlDataAdapter(CMD)
                        da.Fill(dt)
                    End Using
                End Using
            Catch ex As Exception
                LogError(ex.ToString & " :: @ MC_shared.DocumentAccount.GetClientInvoicePaymentDetails")
            End Try
            Return dt
        End Using
    End Function


    ''' <summary>
    ''' Supplier counterpart of GetClientInvoicePaymentDetails, reading suppmoves with the same
    ''' filter and order.
    ''' </summary>
    Public Function GetSupplierInvoicePaymentDetails() As DataTable
        Dim dt As New DataTable("d")
        Using CN As New SqlConnection(StartupRoutines.DB.ExposeDbCnString(1234))
            Try
                Using CMD As New SqlCommand("Select movedate,movetext,invoices,returned,payments,discount from suppmoves where document=@serial or sourcedoc=@serial order by movedate,serial", CN)
                    CMD.Parameters.AddWithValue("@serial", Serial)
                    Using da As New SqlDataAdapter(CMD)
                        da.Fill(dt)
                    End Using
                End Using
            Catch ex As Exception
                LogError(ex.ToString & " :: @ MC_shared.DocumentAccount.GetSupplierInvoicePaymentDetails")
            End Try
            Return dt
        End Using
    End Function

#End Region

#Region "Add Edit Delete Documents"
    Public Shared Function AddEditDocumentinTrans(ByVal SerialToEdit_ As Integer, ByVal movedate_ As Integer, ByVal Code_ As Integer, ByVal DocType_ As SystemEnums.EnumDocTypes, ByVal Store_ As Integer, ByVal SideCode_ As Integer, ByVal Amount_ As Decimal, ByVal SalesTaxes_ As Decimal, ByVal Discount_ As Decimal, ByVal Additions_ As Decimal, ByVal Remarks_ As String, ByVal Scode_ As Integer, ByVal MoveText_ As String, ByVal BaseDocument_ As Integer, ByVal SalesMan_ As Integer, ByVal HasMovement_ As Boolean, ByVal Pos_ As Integer, ByVal Safemove_ As Integer, ByVal Discount1_ As Decimal, ByVal Discount2_ As Decimal, ByVal Discount3_ As Decimal, ByVal DueDate_ As Integer, ByVal DocClass_ As Integer, ByVal Shift As Integer, ByVal CC As Integer, ByVal Coin_ As Integer, ByVal CoinRate_ As Decimal, ByRef CN As SqlConnection, ByRef DBTrans As SqlTransaction, ByVal Activity As Integer, ByVal VisaType As Integer, ByVal VisaNo_ As String, ByVal VisaCustomerName_ As String, ByVal VisaCommission_ As Decimal, ByVal InventorySideCode_ As Integer, ByVal VisaPayment_ As Decimal, ByVal POSUnPaid_ As Decimal) As Integer
        Select Case DocType_
            Case SystemEnums.EnumDocTypes.Purchase_Invoice, SystemEnums.EnumDocTypes.Purchase_Return, SystemEnums.EnumDocTypes.Sales_Invoice, SystemEnums.EnumDocTypes.Sales_Return, SystemEnums.EnumDocTypes.Inner_Purchases, SystemEnums.EnumDocTypes.Inner_Sales, SystemEnums.EnumDocTypes.Purchasing_Order, SystemEnums.EnumDocTypes.Sales_Order
                ' Invoices, returns, inner purchases and sales, and orders require a side code, so
                ' a 0 is refused before anything is written.
                If SideCode_ = 0 Then Throw New Exception("Logical Error at MC_Shared.DocumentAccount.AddEditDocumentinTrans , _SideCode Passed from Referring Code = 0 , _SideCode cannot be Equal Zero")
        End Select
        If SerialToEdit_ > 0 Then
            'Validate Existence of Document
            Using CMDV As New SqlCommand("select count(*) from documents where serial=@serial", DBTrans.Connection, DBTrans)
                CMDV.Parameters.AddWithValue("@serial", SerialToEdit_)

                ' An edit whose row is gone stops with a translated message before the procedure
                ' runs.
                If Not CMDV.ExecuteScalar = 1 Then Throw New SoftexEngine.SoftexException(MC_SharedTranslation.MC_Translation.InventoryVouchers.Messages.UnableToFindVoucher_for_Edit_Please_MakeSure_VoucherStillExists)

            End Using
        End If
        Using Cmd As SqlCommand = StartupRoutines.DB.GetCommand("adddocument", CN, DBTrans, False, True, False, False)
            With Cmd.Parameters
                ' @serial is sent only when editing; for a new document the procedure receives no
                ' serial.
                If SerialToEdit_ > 0 Then .AddWithValue("@serial", SerialToEdit_)
                .AddWithValue("@movedate", movedate_)
                .AddWithValue("@code", Code_)
                .AddWithValue("@store", Store_)
                .AddWithValue("@sidecode", SideCode_)
                .AddWithValue("@amount", Amount_)
                .AddWithValue("@doctype", DocType_)
                .AddWithValue("@salestaxes", SalesTaxes_)
                .AddWithValue("@discount", Discount_)
                .AddWithValue("@additions", Additions_)
                .AddWithValue("@remarks", Remarks_)
                .AddWithValue("@scode", Scode_)
                .AddWithValue("@movetext", MoveText_)
                .AddWithValue("@basedocument", BaseDocument_)
                .AddWithValue("@salesman", SalesMan_)
                ' The flag is sent as the number 1 or as the string 0.
                If HasMovement_ Then
                    .AddWithValue("@hasmovement", 1)
                Else
                    .AddWithValue("@hasmovement", "0")
                End If
                .AddWithValue("@pos", Pos_)
                .AddWithValue("@safemove", Safemove_)
                .AddWithValue("@discount1", Discount1_)
                .AddWithValue("@discount2", Discount2_)
                .AddWithValue("@duedate", DueDate_)
                .AddWithValue("@docclass", DocClass_)
                .AddWithValue("@discount3", Discount3_)
                .AddWithValue("@shift", Shift)
                .AddWithValue("@cc", CC)
                .AddWithValue("@coin", Coin_)
                .AddWithValue("@coinrate", CoinRate_)
                .AddWithValue("@activity", Activity)
                .AddWithValue("@VisaType", VisaType)
                .AddWithValue("@VisaNo", VisaNo_)
                .AddWithValue("@VisaCustomerName", VisaCustomerName_)
                .AddWithValue("@VisaCommission", VisaCommission_)
                .AddWithValue("@InventorySideCode", InventorySideCode_)
                .AddWithValue("@visapayment", VisaPayment_)
                .AddWithValue("@PosUnPaid", POSUnPaid_)

            End With
            Cmd.ExecuteNonQuery()
            ' The output value is converted to Integer on return.
            Return Cmd.Parameters("@newcode").Value
        End Using
    End Function


    ''' <summary>
    ''' Inserts one serial number row for an item on a document within the caller's transaction.
    ''' Details are trimmed first, so Details must not be Nothing, and errors reach the caller.
    ''' </summary>
    Public Shared Sub AddItemSerialNo_of_Document_inTrans(ByVal Document As Integer, ByVal ItemCode As Integer, ByVal Details As String, ByRef CN As SqlConnection, ByRef DBTrans As SqlTransaction)
        Using CMD As New SqlCommand("insert into serialno (document,itemcode,details) values (@document,@itemcode,@details)", CN, DBTrans)
            With CMD.Parameters
                .AddWithValue("@itemcode", ItemCode)
                .AddWithValue("@document", Document)
                .AddWithValue("@details", Details.Trim)
            End With
            CMD.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Next document code for a type and store: the getmaxdoccode procedure's result plus 1, so a
    ''' highest code of 41 gives 42. Without a transaction it uses its own connection and returns 0
    ''' after logging on failure, so 0 means no code. With a transaction it runs on that
    ''' transaction's connection, sees rows the transaction has written, and lets errors reach the
    ''' caller.
    ''' </summary>
    Public Shared Function GetNextCode(ByVal DocumentType As SystemEnums.EnumDocTypes, ByVal StoreCode As Integer, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        If IsNothing(DBTrans) Then
            Using CN As New SqlClient.SqlConnection(StartupRoutines.DB.ExposeDbCnString(1234))
                Try
                    Using CMD As SqlClient.SqlCommand = StartupRoutines.DB.GetCommand("getmaxdoccode", CN, False, False, False, False)
                        With CMD.Parameters
                            .AddWithValue("@doctype", DocumentType)
                            .AddWithValue("@store", StoreCode)
                        End With
                        CN.Open()
                        Dim Res As Integer = CMD.ExecuteScalar + 1
                        CN.Close()
                        Return Res
                    End Using
                Catch ex As Exception
                    LogError(ex.ToString & " :: @ Mc_Shared.DocumentAccount.GetNextCode")
                    Return 0
                End Try
            End Using
        Else
            Using CMD As SqlClient.SqlCommand = StartupRoutines.DB.GetCommand("getmaxdoccode", DBTrans.Connection, DBTrans, False, False, False, False)
                With CMD.Parameters
                    .AddWithValue("@doctype", DocumentType)
                    .AddWithValue("@store", StoreCode)
                End With
                Return CMD.ExecuteScalar + 1
            End Using
        End If
    End Function

    ''' <summary>
    ''' Deletes a document and everything tied to it in one transaction, and returns False on any
    ''' refusal or error. The header date, the item rows with their stores and, when a reason is
    ''' given, the text snapshot are read first through a temporary instance, since they are gone
    ''' once the rows are deleted. If more than one cash, supplier or station move of the listed
    ''' codes matches, the transaction rolls back, an Arabic message is shown and the result is
    ''' False.
    ''' </summary>
    Public Shared Function DeleteDocument(ByVal codex As Integer, ByVal DocType As Integer, ByVal Scode_ As Integer, ByVal DeleteReason_ As String) As Boolean
        ' A serial of 0 is refused at once.
        If codex = 0 Then Return False
        Using CN As New SqlConnection(StartupRoutines.DB.ExposeDbCnString(1234))
            Dim TRN As SqlTransaction = Nothing
            Try
                Dim strDocDetails As String = "", DocDate As Integer, dtItms As DataTable = Nothing
                Using D As New MC_Shared.DocumentAccount_Base(codex)
                    DocDate = D.DocHeader.MoveDate
                    ' The sixth flag adds the store column, which the average price reset near the
                    ' end reads.
                    dtItms = D.GetQuickShortDocItems(, , , , , True)
                    If Not DeleteReason_.Trim.Length = 0 Then strDocDetails = D.ToString_Details
                End Using
                ' The transaction starts only after the reads above, which run on other
                ' connections.
                CN.Open() : TRN = CN.BeginTransaction
                Using CMD As New SqlCommand("", CN, TRN)
                    With CMD.Parameters
                        .AddWithValue("@serial", codex)
                        .AddWithValue("@doctype", DocType)
                        .AddWithValue("@docdate", DocDate)
                    End With
                    ' NOCOUNT OFF makes ExecuteNonQuery report the rows removed. Any count other
                    ' than 1, such as 0 for a wrong document type, throws and rolls back.
                    CMD.CommandText = "SET NOCOUNT OFF;delete from documents where serial=@serial and doctype=@doctype;"
                    If CMD.ExecuteNonQuery <> 1 Then Throw New Exception

                    ' Rental contracts that pointed to this document are unlinked rather than
                    ' deleted.
                    CMD.CommandText = "update rentalcontracts set document=0 where document=@serial"
                    CMD.ExecuteNonQuery()
                    With CMD
                        .CommandText = "Delete from cmoves where document=@serial and movecode in (" & SystemEnums.CashMoveMovingCodes2.Purchase_Invoice & "," & SystemEnums.CashMoveMovingCodes2.Sales_Invoice & "," & SystemEnums.CashMoveMovingCodes2.Another_Entry & "," & SystemEnums.CashMoveMovingCodes2.InnerPurchases & "," & SystemEnums.CashMoveMovingCodes2.Inner_Transfer_Move & "," & SystemEnums.CashMoveMovingCodes2.Inner_Sales & "," & SystemEnums.CashMoveMovingCodes2.Sales_Order & ")"
                        ' At most one matching move per table may be removed here. Two or more
                        ' throw LogicalException, which the catch below turns into the message and
                        ' a rollback.
                        If CMD.ExecuteNonQuery > 1 Then Throw New LogicalException

                        .CommandText = "delete from suppmoves where document=@serial and movecode in (" & SystemEnums.SupplierMoveMovingCodes.Purchase_Invoice & "," & SystemEnums.SupplierMoveMovingCodes.InnerPurchases & "," & SystemEnums.SupplierMoveMovingCodes.IMEXP_Closing & ")"
                        If CMD.ExecuteNonQuery > 1 Then Throw New LogicalException

                        .CommandText = "delete from stationmoves where document=@serial and movecode=0"
                        If CMD.ExecuteNonQuery > 1 Then Throw New LogicalException

                        ' The document's imexpmoves rows are removed without a count check.
                        .CommandText = "delete from imexpmoves where document=@serial"
                        .ExecuteNonQuery()
                        ' Allows 600 seconds for the wide update that follows.
                        .CommandTimeout = 600
                        ' Stamps servernow on every itemmoves row from the document date onward
                        ' for the same stores and items. It must run before the document's own
                        ' itemmoves are deleted, because its subqueries find the stores and items
                        ' through those rows.
                        .CommandText = "update itemmoves set servernow=getdate() where movedate>=@docdate and store in (select store from itemmoves where document=@serial) and itemcode in (select itemcode from itemmoves where document=@serial)" ' Edit stores files
                        .ExecuteNonQuery()
                        ' One batch removes the document's custom fields, serial numbers, docs and
                        ' itemmoves rows, and its income and expense rows.
                        .CommandText = "delete from CustomFields where entitytype=" & SystemEnums.EnumEntityType.Documents & "and sidecode=@serial;delete from serialno where document=@serial;delete from docs where document=@serial;delete from itemmoves where document=@serial;delete from income where document=@serial;delete from expenses where document=@serial"
                        CMD.ExecuteNonQuery()
                        ' For each item row with a store, clears avgbprice on the earliest
                        ' itemmoves row by date for that item and store where qtyin differs from
                        ' qtyout. Rows from the docs fallback carry store 0 and are skipped.
                        For Each r As DataRow In dtItms.Rows
                            If r("store") > 0 Then
                                .CommandText = "update itemmoves set avgbprice=null where serial in (select top 1 im.serial from itemmoves im where im.qtyin<>im.qtyout and im.itemcode=" & r("itemcode") & " and im.store=" & r("store") & " order by im.movedate)"
                                .ExecuteNonQuery()
                            End If
                        Next
                        'Add User Log
                        If Not DeleteReason_.Trim.Length = 0 Then
                            ' The log entry is written inside TRN, so it is lost if the delete
                            ' rolls back.
                            MCUsersLogs_DAO.AddMCUserLogInTrans_WithoutExceptionHandling(Scode_, SystemEnums.EnumEntityType.Documents, codex, MC_SharedTranslation.MC_Translation.SecurityCommonText.VoucherDetailsBeforeDelete & ":" & Environment.NewLine & strDocDetails, MCUsersLogs_DAO.EnumActionCategory.Delete, DocType, DeleteReason_, TRN)
                        End If

                    End With
                End Using
                TRN.Commit()
                CN.Close()
                Return True
            Catch ex As LogicalException
                If Not IsNothing(TRN) Then TRN.Rollback()
                Msg("لا يمكن حذف فاتورة / إذن مرتبط بحركة سداد / مرتجعات / خصم / تسويات . . .", "", Nothing, True)
                Return False
            Catch ex As Exception
                If Not IsNothing(TRN) Then TRN.Rollback()
                LogError(ex.ToString)
                Return False
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Deletes a document's related rows on a command the caller owns, so it joins the caller's
    ''' transaction and leaves commit and rollback to the caller. With DeleteHeaderDocumentRecord
    ''' False, the documents row is kept and only linked rows are removed. Refusals show an Arabic
    ''' message through Msg and throw SilentException instead of returning a value. The snapshot for
    ''' the user log is read before anything is deleted, on a separate connection.
    ''' </summary>
    Public Shared Sub DeleteDocument(ByVal codex As Integer, ByRef cmd As SqlCommand, ByVal DocType As Integer, ByVal DeleteHeaderDocumentRecord As Boolean, ByVal Scode_ As Integer, ByVal DeleteReason_ As String, ByVal DeleteLinkedCustomFieldsOnDocument_ As Boolean, DocDate As Integer)
        If codex = 0 Then Throw New Exception("Unable to Delete Document with ID=0")

        Dim strDocDetails As String = ""
        If Not DeleteReason_.Trim.Length = 0 Then
            Using D As New MC_Shared.DocumentAccount_Base(codex)
                strDocDetails = D.ToString_Details
            End Using
        End If

        ' @serial, @doctype and later @Original_docdate are added to the caller's command, so a
        ' command that already carries these names would have them twice.
        With cmd.Parameters
            .AddWithValue("@serial", codex)
            .AddWithValue("@doctype", DocType)
        End With
        With cmd
            ' The timeout is raised tenfold for the deletes, then set to 600 seconds before the
            ' item moves update.
            .CommandTimeout *= 10
            If DeleteHeaderDocumentRecord Then
                .CommandText = "Delete from documents where serial=@serial and doctype=@doctype"
                If .ExecuteNonQuery <> 1 Then Throw New Exception
            End If

            .CommandText = "update rentalcontracts set document=0 where document=@serial"
            .ExecuteNonQuery()
            ' Only the sales invoice and inner sales cash move codes are removed here, fewer than
            ' in the other overload; more than one match aborts.
            .CommandText = "Delete from cmoves where document=@serial and movecode in (" & SystemEnums.CashMoveMovingCodes2.Sales_Invoice & "," & SystemEnums.CashMoveMovingCodes2.Inner_Sales & ")"
            If .ExecuteNonQuery > 1 Then Softex_Library_Variables_and_Routines.Msg("لا يمكن حذف فاتورة / إذن مرتبط بحركة سداد / مرتجعات / خصم / تسويات . . .", "", Nothing, True) : Throw New SilentException
            .CommandText = "delete from suppmoves where document=@serial and movecode in (" & SystemEnums.SupplierMoveMovingCodes.Purchase_Invoice & "," & SystemEnums.SupplierMoveMovingCodes.InnerPurchases & "," & SystemEnums.SupplierMoveMovingCodes.IMEXP_Closing & ")"
            ' This single-line If nests, so the message and the throw happen only when the header
            ' is being deleted. Otherwise the extra supplier moves stay deleted without objection.
            If .ExecuteNonQuery > 1 Then If DeleteHeaderDocumentRecord Then Softex_Library_Variables_and_Routines.Msg("لا يمكن حذف فاتورة / إذن مرتبط بحركة سداد / مرتجعات / خصم . . . ", "", Nothing, True) : Throw New SilentException
            .CommandText = "delete from stationmoves where document=@serial and movecode=0"
            If .ExecuteNonQuery > 1 Then Softex_Library_Variables_and_Routines.Msg("لا يمكن حذف فاتورة / إذن مربوط بحركة سداد / مرتجعات / خصم . . . ", "", Nothing, True) : Throw New SilentException
            .CommandTimeout = 600
            ' Same stamping as in the other overload, using the document date passed by the
            ' caller, and run before the itemmoves rows it depends on are deleted.
            .CommandText = "update itemmoves set servernow=getdate() where movedate>=@Original_docdate and store in (select store from itemmoves where document=@serial) and itemcode in (select itemcode from itemmoves where document=@serial)"
            .Parameters.AddWithValue("@Original_docdate", DocDate)
            .ExecuteNonQuery()
            ' Custom fields are kept unless the caller asks for their removal.
            If DeleteLinkedCustomFieldsOnDocument_ Then
                .CommandText = "delete from CustomFields where entitytype=" & SystemEnums.EnumEntityType.Documents & "and sidecode=@serial"
                .ExecuteNonQuery()
            End If
            .CommandText = "delete from serialno where document=@serial;delete from docs where document=@serial;delete from itemmoves where document=@serial;delete from income where document=@serial;delete from expenses where document=@serial;delete from imexpmoves where document=@serial"
            .ExecuteNonQuery()

            ' The log entry goes on the command's own transaction.
            If Not DeleteReason_.Trim.Length = 0 Then MCUsersLogs_DAO.AddMCUserLogInTrans_WithoutExceptionHandling(Scode_, SystemEnums.EnumEntityType.Documents, codex, MC_SharedTranslation.MC_Translation.SecurityCommonText.VoucherDetailsBeforeDelete & ":" & Environment.NewLine & strDocDetails, MCUsersLogs_DAO.EnumActionCategory.Delete, DocType, DeleteReason_, .Transaction)
        End With
    End Sub
#End Region

#Region "FIFO / Moving Avg Features & Components"
    ''' <summary>
    ''' Total FIFO cost of a document's item moves: for each row, the FIFO unit price from the
    ''' database function times the row quantity, summed, so 3 units at 10 and 2 at 12 give 54. The
    ''' store is sidecode, the sending store, for inner transfers and store otherwise. Transfers and
    ''' conversion documents count only rows with qtyin 0. Errors are logged and give 0.
    ''' </summary>
    Public Shared ReadOnly Property GetTotalFIFOPriceOnDateforSpecificDocument(ByVal _Document As Integer) As Decimal
        Get
            Using CN As New SqlConnection(StartupRoutines.DB.ExposeDbCnString(1234))
                Try
                    ' The type decides the store column and the row filter; it is read through a
                    ' separate call before the main query.
                    Dim DocType As SystemEnums.EnumDocTypes = GetdocumentDataObject(_Document, False, False).doctype
                    Using CMD As New SqlCommand("select isnull(sum(dbo.GetFIFOPriceForQtyForDoc(i.itemcode,i.movedate," & IIf(DocType = SystemEnums.EnumDocTypes.Inner_Transfer, "d.sidecode", "d.store") & ",(case i.qtyin when i.qtyout then i.qtyin else i.qtyin+i.qtyout end),i.document)*(case i.qtyin when i.qtyout then i.qtyin else i.qtyin+i.qtyout end)),0) from itemmoves i inner join documents d on d.serial=i.document where i.document=@document" & IIf(DocType = SystemEnums.EnumDocTypes.Inner_Transfer Or DocType = SystemEnums.EnumDocTypes.Items_Conversion_And_Processing_Document, " and i.qtyin=0", ""), CN)
                        CMD.Parameters.AddWithValue("@document", _Document)
                        CN.Open()
                        Dim Res As Decimal = CMD.ExecuteScalar
                        CN.Close()
                        Return Res
                    End Using
                Catch ex As Exception
                    LogError(ex.ToString & " :: @@ MC_shared.DocumentAccount.GetTotalFIFOPriceOnDateforSpecificDocument")
                    Return 0D
                End Try
            End Using
        End Get
    End Property

    ''' <summary>
    ''' Same total using the average purchase price function instead of FIFO. Here only inner
    ''' transfers are limited to qtyin 0 rows; conversion documents count all rows. Errors are
    ''' logged and give 0.
    ''' </summary>
    Public Shared ReadOnly Property GetTotalAvgPriceOnDateforSpecificDocument(ByVal _Document As Integer) As Decimal
        Get
            Using CN As New SqlConnection(StartupRoutines.DB.ExposeDbCnString(1234))
                Try
                    Dim DocType As SystemEnums.EnumDocTypes = GetdocumentDataObject(_Document, False, False).doctype
                    Using CMD As New SqlCommand("select isnull(sum(dbo.GetAVGBPrice(i.itemcode,i.movedate," & IIf(DocType = SystemEnums.EnumDocTypes.Inner_Transfer, "d.sidecode", "d.store") & ") * case i.qtyin when i.qtyout then i.qtyin else i.qtyin+i.qtyout end ),0) from itemmoves i inner join documents d on d.serial=i.document where i.document=@document" & IIf(DocType = SystemEnums.EnumDocTypes.Inner_Transfer, " and i.qtyin=0", ""), CN)
                        CMD.Parameters.AddWithValue("@document", _Document)
                        CN.Open()
                        Dim Res As Decimal = CMD.ExecuteScalar
                        CN.Close()
                        Return Res
                    End Using
                Catch ex As Exception
                    LogError(ex.ToString & " :: @@ MC_shared.DocumentAccount.GetTotalAvgPriceOnDateforSpecificDocument")
                    Return 0D
                End Try
            End Using
        End Get
    End Property

    ''' <summary>
    ''' Chooses FIFO or average cost by the system setting; any mode other than FIFO uses the
    ''' average.
    ''' </summary>
    Public Shared ReadOnly Property GetTotalCostOnDateforSpecificDocumentBasedonActivePolicy(ByVal Document_ As Integer) As Decimal
        Get
            Select Case SoftexSetupKeys.InventoryEvaluationMode
                Case SoftexSetupKeys.EnumInventoryEvaluationMode.Fifo
                    Return GetTotalFIFOPriceOnDateforSpecificDocument(Document_)
                Case SoftexSetupKeys.EnumInventoryEvaluationMode.Avg
                    Return GetTotalAvgPriceOnDateforSpecificDocument(Document_)
                Case Else
                    Return GetTotalAvgPriceOnDateforSpecificDocument(Document_)
            End Select
        End Get
    End Property


#End Region

#Region "ItemsIn Costing Document On LC"
    ''' <summary>
    ''' When Calling this method make sure to process IMLC_DataProcessor before updating the uniform pricing to ItemsIn Table
    ''' </summary>
    Public Shared Function UpdateItemsIn_ItemCostPricing_On_LC(ByVal DocSerial_ As Integer, ByVal LC_ As Integer, ByVal ItemsCache_ As DataTable, ByVal ItemsPacksCache_ As DataTable, ByVal ImEtypesCache_ As DataTable, Optional ByVal DBTrans_ As SqlTransaction = Nothing, Optional ByVal LCFinalPricingSheet_ As DataTable = Nothing) As Boolean
        Dim ImLcDp As IMLC_DataProcessor
        Using CN As New SqlConnection(StartupRoutines.DB.ExposeDbCnString(1234))
            Dim DbTrans As SqlTransaction = DBTrans_
            Try
                ImLcDp = New IMLC_DataProcessor(StartupRoutines.DB.ExposeDbCnString(1234), LC_, StartupRoutines.DB.GetDBName, ItemsCache_, ItemsPacksCache_, ImEtypesCache_)
                Using IMDAO As New ItemMoves_DAO(StartupRoutines.DB.ExposeDbCnString(1234), StartupRoutines.DB.GetDBName)
                    Dim ListOfColumns As New List(Of ItemMoves_DAO.EnumColumns)
                    Dim ListOfCriteria As New List(Of ItemMoves_DAO.Criteria)

                    With ListOfColumns
                        .Add(ItemMoves_DAO.EnumColumns.Itemcode)
                        .Add(ItemMoves_DAO.EnumColumns.Price)
                        .Add(ItemMoves_DAO.EnumColumns.Serial)
                    End With

                    With ListOfCriteria
                        .Add(New ItemMoves_DAO.Criteria(ItemMoves_DAO.EnumColumns.Document, SoftexDAO.EnumDataType.Int, DocSerial_, SoftexDAO.EnumOperation.Equal, SoftexDAO.EnumCondition_And_Or.And_, SoftexDAO.EnumConditionPosition.NoBrackets, SoftexDAO.EnumCondition_And_Or.And_))
                    End With

                    ' The items are read inside DbTrans, which is still Nothing when the caller
                    ' passed no transaction.
                    Dim ItemsDataTable As DataTable = IMDAO.GetDataTable(ListOfColumns, ListOfCriteria, , , , , , DbTrans).Tables(0)

                    Dim UpdatedItmsPricingSheetForLC As DataTable = LCFinalPricingSheet_
                    If IsNothing(UpdatedItmsPricingSheetForLC) Then UpdatedItmsPricingSheetForLC = ImLcDp.FinalPricingSheet

                    If IsNothing(DBTrans_) Then CN.Open() : DbTrans = CN.BeginTransaction

                    For Each r As DataRow In ItemsDataTable.Rows
                        ' Each row looks up its item in the sheet. The first matching row's
                        ' unitcost becomes the move's price, and items missing from the sheet keep
                        ' their price.
                        UpdatedItmsPricingSheetForLC.DefaultView.RowFilter = "itemcode=" & r("itemcode")
                        With UpdatedItmsPricingSheetForLC.DefaultView
                            If .Count > 0 Then
                                'Update record
                                IMDAO.Price(r("serial")) = CDec(.Item(0)("unitcost"))
                            End If
                        End With
                    Next
                    ' The total is recomputed from itemmoves inside the same transaction, so the
                    ' header matches the new prices.
                    UpdateDocumentTotalAmount_InTrans(DocSerial_, DbTrans, SystemEnums.EnumDocTypes.Items_In_Doc)
                    If IsNothing(DBTrans_) Then DbTrans.Commit() : CN.Close()
                End Using
                Return True
            Catch ex As Exception
                If Not IsNothing(DbTrans) Then DbTrans.Rollback()
                LogError(ex.ToString & ":: @DocumentAccount.UpdateItemsIn_ItemCostPricing_On_LC")
                Return False
            End Try
        End Using
    End Function

#End Region

#Region "InventoryPricing Methods"

    ''' <summary>
    ''' Sets a document's amount from its itemmoves inside DBTrans_. Inner transfers sum qtyout
    ''' times price over outgoing rows only, so 3 out at 10 matched by 3 in at 10 gives 30 rather
    ''' than 60. Other types use qtyin when in equals out and their sum otherwise, so 5 in at 4
    ''' gives 20. No rows give 0, and errors reach the caller.
    ''' </summary>
    Protected Shared Sub UpdateDocumentTotalAmount_InTrans(ByVal DocSerial_ As Integer, ByVal DBTrans_ As SqlTransaction, ByVal DocType_ As SystemEnums.EnumDocTypes)
        'Make Sure to Always use data from ItemMoves to avoid Variant Results due to reverse calculations based from DOcs
        Dim SqlText As String
        Select Case DocType_
            Case SystemEnums.EnumDocTypes.Inner_Transfer
                SqlText = "update documents set amount=(select isnull(sum(qtyout * price),0)  from itemmoves where qtyout<>0 and document=@document) where serial=@document"
            Case Else
                SqlText = "update documents set amount=(select isnull(sum((case qtyin when qtyout then qtyin else qtyin+qtyout end) * price),0)  from itemmoves where document=@document) where serial=@document"
        End Select
        Using CMD As New SqlCommand(SqlText, DBTrans_.Connection, DBTrans_)
            CMD.Parameters.AddWithValue("@document", DocSerial_)
            CMD.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Reprices the outgoing item moves of a document at cost and recomputes its total, in a
    ''' transaction it opens and commits itself. The store is the sending store for inner transfers
    ''' and the document store otherwise. Under the FIFO policy, each row's cost comes from
    ''' ItemAccount for its quantity out at the document date; under any other policy, the row's
    ''' stored avgbprice is used. Only rows whose price differs are written. Failures are logged and
    ''' return False.
    ''' </summary>
    Public Shared Function UpdateInventoryOutDocument_InTrans(ByVal DocSerial_ As Integer, ByVal PricingPolicy_ As SystemEnums.EnumPricingPolicy) As Boolean
        Using CN As New SqlConnection(StartupRoutines.DB.ExposeDbCnString(1234))
            Dim DbTrans As SqlTransaction = Nothing
            Try
                'Make Sure to Always use data from ItemMoves to avoid Variant Results due to reverse calculations based from DOcs
                Dim DocHeader_ As DocumentAccount_Base.ObjDocumentBasicData = DocumentAccount_Base.GetdocumentDataObject(DocSerial_, False, False)

                Dim StoreSerial As Integer = 0
                With DocHeader_
                    Select Case .doctype
                        Case SystemEnums.EnumDocTypes.Inner_Transfer
                            StoreSerial = .sidecode
                        Case Else
                            StoreSerial = .store
                    End Select
                    ' A 0 store stops the routine before the transaction is opened.
                    If StoreSerial = 0 Then Throw New Exception("Logical Error As Store = Zero , Cannot Continue @DocumentAccount.UpdateInventoryOutDocument_InTrans_NoExceptionHandling")
                End With

                CN.Open()
                DbTrans = CN.BeginTransaction
                Using ItmDao As New ItemMoves_DAO(StartupRoutines.DB.ExposeDbCnString(1234), StartupRoutines.DB.GetDBName)
                    Dim ListOfColumns As New List(Of ItemMoves_DAO.EnumColumns)
                    Dim ListOfCriteria As New List(Of ItemMoves_DAO.Criteria)

                    With ListOfColumns
                        .Add(ItemMoves_DAO.EnumColumns.Itemcode)
                        .Add(ItemMoves_DAO.EnumColumns.Price)
                        .Add(ItemMoves_DAO.EnumColumns.Serial)
                        .Add(ItemMoves_DAO.EnumColumns.Qtyout)
                        .Add(ItemMoves_DAO.EnumColumns.Packsize)
                        .Add(ItemMoves_DAO.EnumColumns.Avgbprice)
                    End With

                    With ListOfCriteria
                        .Add(New ItemMoves_DAO.Criteria(ItemMoves_DAO.EnumColumns.Document, SoftexDAO.EnumDataType.Int, DocSerial_, SoftexDAO.EnumOperation.Equal, SoftexDAO.EnumCondition_And_Or.And_, SoftexDAO.EnumConditionPosition.NoBrackets, SoftexDAO.EnumCondition_And_Or.And_))
                        If DocHeader_.doctype = SystemEnums.EnumDocTypes.Inner_Transfer Then
                            ' For transfers only rows with quantity out are repriced; incoming
                            ' rows keep their price.
                            .Add(New ItemMoves_DAO.Criteria(ItemMoves_DAO.EnumColumns.Qtyout, SoftexDAO.EnumDataType.Int, 0, SoftexDAO.EnumOperation.NotEqual, SoftexDAO.EnumCondition_And_Or.And_, SoftexDAO.EnumConditionPosition.NoBrackets, SoftexDAO.EnumCondition_And_Or.And_))
                        End If
                    End With

                    Dim ItemsList As DataTable = ItmDao.GetDataTable(ListOfColumns, ListOfCriteria, , , , , , DbTrans).Tables(0)

                    For Each r As DataRow In ItemsList.Rows
                        Dim ItmAccount As New ItemAccount(r("itemcode"))
                        Try
                            Dim AvgCostOnTransDate As Decimal = 0D
                            ' The policy is read from the system setting for each row.
                            Select Case SharedFunctions.GetSystemCurrentInventoryPricingPolicy()
                                Case SystemEnums.EnumPricingPolicy.FIFO
                                    AvgCostOnTransDate = ItmAccount.FIFOPriceOnDateforSpecificQtyOnSpecificDocument(DocHeader_.movedate, StoreSerial, r("qtyout"), DocHeader_.serial)
                                Case Else
                                    AvgCostOnTransDate = r("avgbprice")
                            End Select

                            If Not AvgCostOnTransDate = r("price") Then
                                ' The stored price is per base unit, the same unit as the
                                ' cost, so the cost is stored as it is.
                                ItmDao.Price(r("serial")) = AvgCostOnTransDate
                            End If
                        Finally
                            ' Each ItemAccount is disposed in Finally, even when the cost lookup
                            ' throws.
                            If Not IsNothing(ItmAccount) Then ItmAccount.Dispose()
                        End Try
                    Next
                End Using
                ' The total is recomputed from the updated itemmoves before the commit.
                UpdateDocumentTotalAmount_InTrans(DocSerial_, DbTrans, DocHeader_.doctype)
                DbTrans.Commit()
                CN.Close()
                Return True
            Catch ex As Exception
                LogError(ex.ToString & " :: @DocumentAccount.")
                Return False
            End Try
        End Using
    End Function
#End Region

#Region "Dispose Code"
    ''' <summary>
    ''' Set by Dispose. The class holds no resources, so disposing only records this flag.
    ''' </summary>
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
            End If
        End If
        Me.disposedValue = True
    End Sub

    ''' <summary>
    ''' Calls Dispose(True) and tells the runtime that no finalization is needed.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class
