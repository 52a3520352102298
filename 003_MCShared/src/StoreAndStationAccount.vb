' Reads and writes station and store records in SQL Server through ADO.NET. StationAccount builds
' a dated account statement for one station from the stationmoves table and adds an
' opening-balance row. StoreAccount loads one store's settings into ObjStoreBasicData, saves them
' through the Addstore stored procedure with a Result code, and values stock held across a set of
' stores using either FIFO or average pricing. Each method opens its own short-lived connection
' from a connection string taken from StartupRoutines.DB. Failures are written through LogError
' and turned into a default return value rather than rethrown.
Imports System.Data
Imports System.Data.SqlClient
Imports TelerikData
Imports SoftexLangEngine
Imports SoftexEngine

''' <summary>
''' Station Account
''' </summary>
Public Class StationAccount
    Implements IDisposable

    Private Serial As Integer = 0
    ''' <summary>
    ''' Connection string captured at construction; each method opens a fresh connection with it
    ''' rather than holding one open.
    ''' </summary>
    Private ConnStr As String = ""
    Public Sub New(StationSerial As Integer)
        Serial = StationSerial
        ConnStr = StartupRoutines.DB.ExposeDbCnString(1234)
    End Sub

    ''' <summary>
    ''' Works in two steps on one command: a scalar query gets the net balance of all moves strictly
    ''' before FromDate, then the moves from FromDate to ToDate inclusive are filled into the table.
    ''' Dates are integers compared directly, so they must use the same encoding as movedate. The
    ''' document column appears in the result only when ShowDocument is True.
    ''' </summary>
    Public Function GetAccountStatmentReport(FromDate As Integer, ToDate As Integer _
                                             , Optional ShowDocument As Boolean = False) As DataTable

        ' Returned even when a query fails, so the caller may get an empty or partly filled table
        ' with no sign of the error.
        Dim RepDataTbl As New DataTable("d")

        Dim TotalPrevInvoices As Decimal

        Using cn As New SqlClient.SqlConnection(ConnStr)
            Try
                ' Example: earlier moves with invoices 1000, payments 300, returned 50 and
                ' discount 0 give 650. With no earlier moves, isnull makes the result 0, and no
                ' opening row is added later.
                Using cm As New SqlCommand("select isnull(sum(invoices-payments-returned-discount),0) from stationmoves where station=@serial and movedate<@startx", cn)
                    cm.CommandTimeout = 240
                    cm.Parameters.AddWithValue("@serial", Serial)
                    cm.Parameters.AddWithValue("@startx", FromDate)
                    ' The scalar query opens and closes the connection itself; da.Fill below then
                    ' opens and closes the closed connection on its own.
                    cn.Open()
                    TotalPrevInvoices = cm.ExecuteScalar
                    cn.Close()

                    ' Reuses the same command, which still holds @serial and @startx, so only the
                    ' end date has to be added before filling.
                    cm.CommandText = "Select movedate,movetext,invoices,returned,payments,discount" _
                        & IIf(ShowDocument, ",document", "") _
                        & " from stationmoves where station=@serial and movedate between @Startx and @Endx"
                    cm.Parameters.AddWithValue("@endx", ToDate)

                    ' Moves on the same date keep a fixed order by their serial, so running
                    ' balances computed from the rows stay repeatable.
                    cm.CommandText &= " order by movedate,serial"
                    Using da As New SqlDataAdapter(cm)
                        da.Fill(RepDataTbl)
                    End Using

                    ' The opening row is appended after Fill, so it is the last row of the table,
                    ' not the first, and its movedate is left empty. A negative balance also goes
                    ' into invoices, e.g. -200 appears as invoices -200.
                    If TotalPrevInvoices <> 0 Then
                        Dim newdtrow As DataRow = RepDataTbl.NewRow
                        With newdtrow
                            .Item("invoices") = TotalPrevInvoices
                            .Item("movetext") = "رصـيــد فتــره سابقـــه"
                            .Item("payments") = 0
                            .Item("returned") = 0
                            .Item("discount") = 0
                        End With
                        RepDataTbl.Rows.Add(newdtrow)
                    End If

                End Using
            Catch ex As Exception
                ' Errors are logged only; the caller cannot tell a failed query from a station
                ' with no moves.
                LogError(ex.ToString)
            End Try
        End Using

        Return RepDataTbl
    End Function

    'To detect redundant calls
    Private disposedValue As Boolean = False

    'IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' No resources are held, so disposing only sets the flag; calling Dispose twice does
        ' nothing more.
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

End Class

''' <summary>
''' Data access for store master records and store-wide inventory valuation; the instance methods
''' use the connection string read in the constructor.
''' </summary>
Public Class StoreAccount
    Implements IDisposable
    Private ConnStr As String = ""


    ''' <summary>
    ''' Outcome of AddEditRecord: SavedBefore when SQL Server rejects a duplicate key, Error_ for
    ''' any other failure.
    ''' </summary>
    Public Enum Result
        Error_
        Success
        SavedBefore

    End Enum
    Public Enum EnumDeleteResult
        Error_
        Unable_to_Delete_due_to_Linked_Data_Existed
        Success

    End Enum

    Public Sub New()
        ConnStr = StartupRoutines.DB.ExposeDbCnString(1234)
    End Sub

    ''' <summary>
    ''' In-memory copy of one stores row; the allow flags are Booleans here although the table holds
    ''' them as 1 or 0.
    ''' </summary>
    Public Class ObjStoreBasicData
        Public name As String = ""
        Public serial As Integer
        Public status As Integer
        Public address As String = ""
        Public remarks As String = ""
        Public branch As Integer
        Public allowpurchases As Boolean
        Public allowsales As Boolean
        Public allowpurchasesreturn As Boolean
        Public allowsalesreturn As Boolean
        Public allowconsume As Boolean
        Public allowproduce As Boolean
        Public allowproduceout As Boolean
        Public allowconsumeout As Boolean
        Public code As Integer
        Public startcode As Integer
        Public endcode As Integer
    End Class

    ''' <summary>
    ''' Returns an object whose serial stays 0, with default fields, when no store has that serial,
    ''' and returns Nothing when any error occurs, so callers must check for both.
    ''' </summary>
    Public Function GetStoreBasicDataObj(ByVal Serial As Integer) As ObjStoreBasicData
        Dim myobj As New ObjStoreBasicData
        Using cn As New SqlClient.SqlConnection(ConnStr)
            Using cm As New SqlClient.SqlCommand("select name,status,address,remarks" _
                                                 & ",branch,allowpurchases,allowsales" _
                                                 & ",allowpurchasesreturn,allowsalesreturn" _
                                                 & ",allowconsume,allowproduce,allowproduceout" _
                                                 & ",allowconsumeout" _
                                                 & ",code,startcode,endcode" _
            & " from stores where serial=@serial", cn)

                cm.Parameters.AddWithValue("@serial", Serial)
                Try
                    cn.Open()
                    Dim RS As SqlClient.SqlDataReader
                    RS = cm.ExecuteReader()
                    If RS.Read Then
                        myobj.serial = Serial
                        ' Columns are assigned straight from the reader, so a NULL in any of them
                        ' raises a cast error, which the Catch turns into a Nothing result.
                        myobj.name = RS.Item("name")
                        myobj.status = RS.Item("status")
                        myobj.address = RS.Item("address")
                        myobj.remarks = RS.Item("remarks")
                        myobj.branch = RS.Item("branch")
                        ' Only a stored value of exactly 1 gives True; 0 or any other number, e.g.
                        ' 2, gives False.
                        If RS.Item("allowpurchases") = 1 Then
                            myobj.allowpurchases = True
                        Else
                            myobj.allowpurchases = False
                        End If
                        If RS.Item("allowsales") = 1 Then
                            myobj.allowsales = True
                        Else
                            myobj.allowsales = False
                        End If
                        If RS.Item("allowpurchasesreturn") = 1 Then
                            myobj.allowpurchasesreturn = True
                        Else
                            myobj.allowpurchasesreturn = False
                        End If
                        If RS.Item("allowsalesreturn") = 1 Then
                            myobj.allowsalesreturn = True
                        Else
                            myobj.allowsalesreturn = False
                        End If
                        If RS.Item("allowconsume") = 1 Then
                            myobj.allowconsume = True
                        Else
                            myobj.allowconsume = False
                        End If
                        If RS.Item("allowproduce") = 1 Then
                            myobj.allowproduce = True
                        Else
                            myobj.allowproduce = False
                        End If
                        If RS.Item("allowproduceout") = 1 Then
                            myobj.allowproduceout = True
                        Else
                            myobj.allowproduceout = False
                        End If
                        If RS.Item("allowconsumeout") = 1 Then
                            myobj.allowconsumeout = True
                        Else
                            myobj.allowconsumeout = False
                        End If
                        myobj.code = RS.Item("code")
                        myobj.startcode = RS.Item("startcode")
                        myobj.endcode = RS.Item("endcode")
                        RS.Close()
                    End If
                    RS = Nothing
                    cn.Close()

                Catch ex As Exception
                    LogError(ex.ToString)
                    myobj = Nothing
                End Try
            End Using
        End Using

        Return myobj
    End Function

    ''' <summary>
    ''' Inserts or updates through one stored procedure: a serial of 0 means a new store, and on
    ''' success the new key is written back through the ByRef serial. The Booleans are sent as 1 or
    ''' 0 so they match what GetStoreBasicDataObj reads back.
    ''' </summary>
    Public Function AddEditRecord(ByRef serial As Integer _
                                        , ByVal name As String _
                                        , ByVal status As Integer _
                                        , ByVal address As String _
                                        , ByVal remarks As String _
                                        , ByVal branch As Integer _
                                        , ByVal allowpurchases As Boolean _
                                        , ByVal allowsales As Boolean _
                                        , ByVal allowpurchasesreturn As Boolean _
                                        , ByVal allowsalesreturn As Boolean _
                                        , ByVal allowconsume As Boolean _
                                        , ByVal allowproduce As Boolean _
                                        , ByVal allowproduceout As Boolean _
                                        , ByVal allowconsumeout As Boolean _
                                        , ByVal code As Integer _
                                        , ByVal startcode As Integer _
                                        , ByVal endcode As Integer _
                                         ) As Result
        ' A new Result holds its first member, Error_, until a branch below sets it.
        Dim res As New Result

        Using cn As New SqlClient.SqlConnection(ConnStr)
            ' The @newcode value read after execution is never added here, so it must be among the
            ' parameters this call puts on the command.
            Using cm As SqlClient.SqlCommand = StartupRoutines.DB.GetCommand("Addstore", cn, False, True, False, False)

                With cm.Parameters
                    .AddWithValue("@name", name)
                    .AddWithValue("@status", status)
                    .AddWithValue("@address", address)
                    .AddWithValue("@remarks", remarks)
                    .AddWithValue("@branch", branch)
                    If allowpurchases = True Then
                        .AddWithValue("@allowpurchases", 1)
                    Else
                        .AddWithValue("@allowpurchases", 0)
                    End If
                    If allowsales = True Then
                        .AddWithValue("@allowsales", 1)
                    Else
                        .AddWithValue("@allowsales", 0)
                    End If
                    If allowpurchasesreturn = True Then
                        .AddWithValue("@allowpurchasesreturn", 1)
                    Else
                        .AddWithValue("@allowpurchasesreturn", 0)
                    End If
                    If allowsalesreturn = True Then
                        .AddWithValue("@allowsalesreturn", 1)
                    Else
                        .AddWithValue("@allowsalesreturn", 0)
                    End If
                    If allowconsume = True Then
                        .AddWithValue("@allowconsume", 1)
                    Else
                        .AddWithValue("@allowconsume", 0)
                    End If
                    If allowproduce = True Then
                        .AddWithValue("@allowproduce", 1)
                    Else
                        .AddWithValue("@allowproduce", 0)
                    End If
                    If allowproduceout = True Then
                        .AddWithValue("@allowproduceout", 1)
                    Else
                        .AddWithValue("@allowproduceout", 0)
                    End If
                    If allowconsumeout = True Then
                        .AddWithValue("@allowconsumeout", 1)
                    Else
                        .AddWithValue("@allowconsumeout", 0)
                    End If
                    .AddWithValue("@code", code)
                    .AddWithValue("@startcode", startcode)
                    .AddWithValue("@endcode", endcode)
                    ' Sent for both insert and edit; the value 0 is what marks a new record.
                    .AddWithValue("@serial", serial)
                End With


                Try
                    cn.Open()
                    cm.ExecuteNonQuery()
                    cn.Close()
                    ' Only new records take the generated key; for an edit the caller's serial is
                    ' left as it was.
                    If serial = 0 Then serial = cm.Parameters("@newcode").Value
                    res = Result.Success

                    ' Runs only after the save has succeeded; if it throws, the general Catch
                    ' reports Error_ even though the row is already saved.
                    UpdateKey("stores", "")
                Catch exk As SqlClient.SqlException
                    LogError(exk.ToString)
                    ' SQL Server error 2601 is a duplicate key in a unique index, reported to the
                    ' caller as SavedBefore.
                    If exk.Number = 2601 Then
                        res = Result.SavedBefore
                    Else
                        res = Result.Error_
                    End If

                Catch ex As Exception
                    LogError(ex.ToString)
                    res = Result.Error_
                End Try
            End Using
        End Using

        Return res
    End Function


    'Whole Stores Inventory
    Public Shared Function GetStoresInventoryEvaluationOnDate(ByVal OnDate As Integer, ByVal Stores As List(Of Integer)) As Decimal
        Using cn As New SqlClient.SqlConnection(StartupRoutines.DB.ExposeDbCnString(1234))
            Try
                ' Starting with -1 keeps the IN list valid when Stores is empty, giving in(-1);
                ' stores 5 and 7 give in(-1,5,7).
                Dim strStores As New System.Text.StringBuilder("-1")
                For Each storeIt As Integer In Stores
                    strStores.Append(",").Append(storeIt)
                Next
                Using cm As New SqlClient.SqlCommand("", cn)

                    ' The pricing policy picks the SQL function. FIFO prices the net quantity
                    ' itself through GetFIFOPriceForQty, and average pricing uses GetAVGbprice for
                    ' the item and store. Example: net quantity 10 at price 4 adds 40 to the
                    ' total.
                    If GetSystemCurrentInventoryPricingPolicy() = SystemEnums.EnumPricingPolicy.FIFO Then
                        cm.CommandText = "select isnull(sum(price * qty),0) from " _
                        & "(select sum(qtyin-qtyout) as qty,im.itemcode,im.store,dbo.GetFIFOPriceForQty(im.itemcode,@movedate ,im.store, SUM(im.qtyin-im.qtyout)) as price " _
                        & "from itemmoves im inner join items i on i.serial=im.itemcode where i.status=1 " _
                        & "and im.store in(" & strStores.ToString & ") and im.movedate<=@movedate group by im.store,im.itemcode) derivertbl"
                    Else 'AVG
                        cm.CommandText = "select isnull(SUM(price * qty),0) from " _
                        & "(select sum(qtyin-qtyout) as qty,im.itemcode,im.store,dbo.GetAVGbprice(im.itemcode,@movedate ,im.store) as price " _
                        & "from itemmoves im inner join items i on i.serial=im.itemcode where i.status=1 " _
                        & "and im.store in(" & strStores.ToString & ") and im.movedate<=@movedate group by im.store,im.itemcode) derivertbl"
                    End If
                    cm.Parameters.AddWithValue("@movedate", OnDate)
                    cn.Open()
                    ' The SqlCommand default of 30 seconds becomes 300, since the per-item pricing
                    ' functions run once per group.
                    cm.CommandTimeout *= 10 'Ten times the time
                    ' The scalar is returned by assigning to the function name; isnull makes it 0
                    ' when no rows match.
                    GetStoresInventoryEvaluationOnDate = cm.ExecuteScalar
                    cn.Close()
                End Using
            Catch ex As Exception
                LogError(ex.ToString & " :: @ MC_shared.StoreAccount.GetStoresInventoryEvaluationOnDate")
                ' A failure also yields 0, which callers cannot tell apart from an empty
                ' inventory.
                Return 0
            End Try
        End Using
    End Function


#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' As in StationAccount, nothing is released; the flag only records that Dispose has run.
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
