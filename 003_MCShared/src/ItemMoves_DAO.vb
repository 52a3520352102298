' Reads and writes rows of the Itemmoves table on SQL Server, and splits item barcodes that carry
' embedded C1 and C2 codes. Whole rows go through LoadItem, SaveData, DeleteItem and
' UpdateDataTable. Filtered lists go through GetDataTable and GetListDataObj, which turn Criteria
' and SortColumn objects into SQL text plus parameters by way of Getfilters, GetSortQuery and
' GetColumnName. One property per column reads from, and writes through, a single cached row in
' DataObj, and reloads it with LoadItem when another Serial is asked for. Methods that take an
' optional SqlTransaction run on the caller's connection when one is given and otherwise open and
' close their own; DeleteSomeItems and UpdateDataTable begin their own transaction when none is
' given, so a failure undoes all their changes.
Imports System.Data.SqlClient
Imports System.Text
''' <summary>
''' One instance serves any number of rows: every method takes its row key or filter as an argument,
''' and the only row kept between calls is the one in DataObj.
''' </summary>
Public Class ItemMoves_DAO
    Inherits SoftexDAO
    Implements IDisposable

    ''' <summary>
    ''' The single cached row behind every column property: the row LoadItem last stored, with the
    ''' fields setters wrote to it since. A getter returns from it only for its own Serial.
    ''' </summary>
    Private DataObj As itemmoveInfo = Nothing


    ''' <summary>
    ''' Splits a scanned barcode into the item's main code and its C1 and C2 codes, using fixed
    ''' lengths read from setup keys on every call. The barcode must start with the configured
    ''' identifier, which is stripped first. A setup key that is present puts the main code first;
    ''' otherwise it comes last. Worked example with identifier length 2, main 5, C1 3, C2 2 and a
    ''' 12-character code: 10 characters remain. Main first gives main = 0-4, C1 = 5-7, C2 = 8-9.
    ''' Main last gives main = 5-9, C1 = 0-2, C2 = 3-4.
    ''' </summary>
    Public Shared Function GetC1C2_EmbeddedBarCode_BreakDown(BarCode_ As String) As EmbeddedBarCode_BreakDown
        Dim BarCodeMainCode As String
        ' Returned unchanged when any precondition below fails, so the caller then sees an empty
        ' main code, IsItemFound False and both codes 0.
        Dim Out_ As New EmbeddedBarCode_BreakDown("", 0, 0)
        Dim EmbeddIdentifierkeyValue As String = SoftexSetupKeys.GetKeyValue(SoftexSetupKeys.EnumSoftexKeyValue.BarCode_C1_C2_EmbeddingMode_Identification_Digits)
        ' Val returns 0 for a missing or non-numeric key value, and a main-code length of 0 makes
        ' the method return the empty result straight away.
        Dim ItemMoveMainCode_FixedLenght As Integer = Val(SoftexSetupKeys.GetKeyValue(SoftexSetupKeys.EnumSoftexKeyValue.BarCode_C1_C2_EmbeddingMode_MainItemCode_FixedLenght))
        ' The C1 and C2 lengths are not validated here; they only limit how many characters are
        ' taken further down.
        Dim ItemMoveC1_FixedLenght As Integer = Val(SoftexSetupKeys.GetKeyValue(SoftexSetupKeys.EnumSoftexKeyValue.BarCode_C1_Fields_BarCode_FixedLenght))
        Dim ItemMoveC2_FixedLenght As Integer = Val(SoftexSetupKeys.GetKeyValue(SoftexSetupKeys.EnumSoftexKeyValue.BarCode_C2_Fields_BarCode_FixedLenght))
        Try
            ' Three early exits: no configured main-code length; a trimmed barcode shorter than
            ' identifier plus main code; or a barcode that does not begin with the identifier.
            ' Example: identifier length 2 and main length 5 need at least 7 characters after
            ' trimming. The length test trims, but StartsWith and the slicing below use the
            ' untrimmed string, so a leading space makes the prefix test fail.
            If (ItemMoveMainCode_FixedLenght = 0) OrElse (EmbeddIdentifierkeyValue.Length + ItemMoveMainCode_FixedLenght) > BarCode_.Trim.Length OrElse BarCode_.StartsWith(EmbeddIdentifierkeyValue) = False Then
                Return Out_
            End If

            BarCodeMainCode = String.Copy(BarCode_)
            ' The identifier is removed by length, not by content, because the StartsWith test
            ' above has already matched it.
            If EmbeddIdentifierkeyValue.Length > 0 Then BarCodeMainCode = BarCodeMainCode.Remove(0, EmbeddIdentifierkeyValue.Length)

            ' IfExists only tests whether the key is present, so its stored value does not matter
            ' here; present means the main code comes first.
            If SoftexSetupKeys.IfExists(SoftexSetupKeys.EnumSoftexKeyValue.BarCode_C1_C2_EmbeddingMode_ShowMainItemCodeFirst) = True Then
                '[Embedd Id][ItemMainCode][C1][C2]
                Out_.ItemMainCode = BarCodeMainCode.Substring(0, ItemMoveMainCode_FixedLenght)
                ' IsItemFound turns True as soon as the main code is sliced, even if C1 or C2 then
                ' do not fit; a code that does not fit stays 0.
                Out_.IsItemFound = True
                BarCodeMainCode = BarCodeMainCode.Remove(0, ItemMoveMainCode_FixedLenght)
                ' C1 is taken only when enough characters remain; otherwise C1 stays 0, and C2 is
                ' read from the same unchanged remainder.
                If BarCodeMainCode.Length >= ItemMoveC1_FixedLenght Then
                    ' The slice is assigned to an Integer field, so it must be digits. A
                    ' non-numeric slice raises a conversion error, which the Catch logs, and Out_
                    ' is returned with the main code already set.
                    Out_.ItemMoveC1_Code = BarCodeMainCode.Substring(0, ItemMoveC1_FixedLenght)
                    BarCodeMainCode = BarCodeMainCode.Remove(0, ItemMoveC1_FixedLenght)
                End If
                ' C2 needs only what is left after C1; any characters beyond the C2 length are
                ' ignored.
                If BarCodeMainCode.Length >= ItemMoveC2_FixedLenght Then
                    Out_.ItemMoveC2_Code = BarCodeMainCode.Substring(0, ItemMoveC2_FixedLenght)
                End If
            Else
                '[Embedd Id][C1][C2][ItemMainCode]
                Out_.ItemMainCode = BarCodeMainCode.Substring(BarCodeMainCode.Length - ItemMoveMainCode_FixedLenght)
                ' Here the main code is the last characters and stays inside BarCodeMainCode, so
                ' the length tests below subtract its length to keep C1 and C2 from reaching into
                ' it.
                Out_.IsItemFound = True

                ' Example: 10 characters, main 5, C1 3 gives 10 - 5 = 5, which is at least 3, so
                ' C1 is the first 3 characters and 7 remain.
                If (BarCodeMainCode.Length - ItemMoveMainCode_FixedLenght) >= ItemMoveC1_FixedLenght Then
                    Out_.ItemMoveC1_Code = BarCodeMainCode.Substring(0, ItemMoveC1_FixedLenght)
                    BarCodeMainCode = BarCodeMainCode.Remove(0, ItemMoveC1_FixedLenght)
                End If
                ' After C1 is removed, 7 - 5 = 2, so a C2 length of 2 fits and takes characters
                ' 0-1 of the remainder, while a C2 length of 3 would leave C2 at 0.
                If (BarCodeMainCode.Length - ItemMoveMainCode_FixedLenght) >= ItemMoveC2_FixedLenght Then
                    Out_.ItemMoveC2_Code = BarCodeMainCode.Substring(0, ItemMoveC2_FixedLenght)

                End If
            End If
        Catch ex As Exception
            ' Any failure, including a non-numeric C1 or C2 slice, is logged with the barcode, and
            ' the partly filled Out_ is still returned below.
            LogError(ex, ":: @ItemMoves_DAO.GetC1C2_EmbeddedBarCode_BreakDown (BarCode_=" & BarCode_ & ")")
        End Try

        ' Callers tell a hit from a miss by IsItemFound, not by an exception, since every path
        ' ends here.
        Return Out_

    End Function



    ''' <summary>
    ''' Reports whether any Itemmoves row has this batch number for this item, optionally limited to
    ''' one store and skipping the rows of one document. A value of 0 for StoreCode_ or
    ''' DocumentIDToExclude_ drops that condition, so 0 itself can never be filtered on. A failed
    ''' query is logged and also returns False, so False means either no match or an error.
    ''' </summary>
    Public Function IfExists_BatchNo_NoExHandling(BatchNo_ As String, ItemCode_ As Integer,
                                                  Optional StoreCode_ As Integer = 0,
                                                  Optional DocumentIDToExclude_ As Integer = 0) As Boolean


        Using Con As New SqlConnection(ConStr)
            ' TOP 1 stops the read after one row, because only the presence of a row matters, not
            ' its serial value.
            Using Da As New SqlDataAdapter("select top 1 serial from itemmoves where batchno=@batchno" &
                                           " and itemcode=@itemcode", Con)
                With Da.SelectCommand
                    ' The SQL text and the parameter list grow together: each condition appended
                    ' here gets its parameter below under the same test, so the two If blocks must
                    ' change in step.
                    If DocumentIDToExclude_ <> 0 Then .CommandText &= " and document<>@documentid"
                    If StoreCode_ <> 0 Then .CommandText &= " and store=@store"
                End With

                With Da.SelectCommand.Parameters
                    .AddWithValue("@batchno", BatchNo_)
                    .AddWithValue("@itemcode", ItemCode_)
                    If DocumentIDToExclude_ <> 0 Then .AddWithValue("@documentid", DocumentIDToExclude_)
                    If StoreCode_ <> 0 Then .AddWithValue("@store", StoreCode_)
                End With

                Try
                    Using Dt As New DataTable
                        ' SqlDataAdapter.Fill opens the closed connection and closes it again
                        ' afterwards, which is why Con is never opened here.
                        Da.Fill(Dt)
                        If Dt.Rows.Count > 0 Then
                            Return True
                        Else
                            Return False
                        End If
                    End Using

                Catch ex As Exception
                    LogError(ex.ToString & " :: @ITemMoves_Dao_Partial.IfExists_BatchNo_NoExHandling")
                    ' The error is logged and folded into the same False as an empty result.
                    Return False
                End Try
            End Using
        End Using
    End Function


    ''' <summary>
    ''' Both arguments are passed straight to the base constructor; this constructor adds no work of
    ''' its own.
    ''' </summary>
    Public Sub New(ByVal _ConStr As String, ByVal _DBName As String)
        MyBase.New(_ConStr, _DBName)

    End Sub


    ''' <summary>
    ''' Reads one row by Serial into a new itemmoveInfo and, unless UpdateInternalObj is False,
    ''' stores it as the cached row. There are three outcomes: a found row fills every non-null
    ''' column and sets Serial; no row returns a default object whose Serial is 0; any error is
    ''' logged and returns Nothing. Because a not-found object has Serial 0, the cache never matches
    ''' a nonzero Serial afterwards, so each later getter call for that Serial queries again.
    ''' </summary>
    Public Function LoadItem(Serial As Integer, Optional UpdateInternalObj As Boolean = True) As itemmoveInfo
        Dim ItemObj As New itemmoveInfo()
        ' Column names come from GetColumnName, the same source SaveData uses, so LoadItem reads
        ' exactly the columns SaveData writes.
        Using Con As New SqlConnection(ConStr)
            Using command As New SqlCommand("select * from [Itemmoves] where " & _
                                            "[" & GetColumnName(EnumColumns.Serial) & "]=@Serial", Con)
                command.Parameters.AddWithValue("@Serial", Serial)
                Try
                    Con.Open()
                    Dim dr As SqlDataReader = command.ExecuteReader()
                    If dr.Read Then
                        ' Serial is copied from the argument, not from the column, and is set only
                        ' when a row was actually read.
                        ItemObj.Serial = Serial
                        '------------------------------
                        If IsDBNull(dr(GetColumnName(EnumColumns.Movedate))) = False Then ItemObj.Movedate = dr(GetColumnName(EnumColumns.Movedate))
                        If IsDBNull(dr(GetColumnName(EnumColumns.Store))) = False Then ItemObj.Store = dr(GetColumnName(EnumColumns.Store))
                        If IsDBNull(dr(GetColumnName(EnumColumns.Itemcode))) = False Then ItemObj.Itemcode = dr(GetColumnName(EnumColumns.Itemcode))
                        If IsDBNull(dr(GetColumnName(EnumColumns.Qtyin))) = False Then ItemObj.Qtyin = dr(GetColumnName(EnumColumns.Qtyin))
                        If IsDBNull(dr(GetColumnName(EnumColumns.Qtyout))) = False Then ItemObj.Qtyout = dr(GetColumnName(EnumColumns.Qtyout))
                        If IsDBNull(dr(GetColumnName(EnumColumns.Price))) = False Then ItemObj.Price = dr(GetColumnName(EnumColumns.Price))
                        If IsDBNull(dr(GetColumnName(EnumColumns.Document))) = False Then ItemObj.Document = dr(GetColumnName(EnumColumns.Document))
                        If IsDBNull(dr(GetColumnName(EnumColumns.Posdoc))) = False Then ItemObj.Posdoc = dr(GetColumnName(EnumColumns.Posdoc))
                        If IsDBNull(dr(GetColumnName(EnumColumns.Movecode))) = False Then ItemObj.Movecode = dr(GetColumnName(EnumColumns.Movecode))
                        If IsDBNull(dr(GetColumnName(EnumColumns.Salestaxes))) = False Then ItemObj.Salestaxes = dr(GetColumnName(EnumColumns.Salestaxes))
                        If IsDBNull(dr(GetColumnName(EnumColumns.Movetext))) = False Then ItemObj.Movetext = dr(GetColumnName(EnumColumns.Movetext))
                        If IsDBNull(dr(GetColumnName(EnumColumns.Addvalue))) = False Then ItemObj.Addvalue = dr(GetColumnName(EnumColumns.Addvalue))
                        If IsDBNull(dr(GetColumnName(EnumColumns.Batchno))) = False Then ItemObj.Batchno = dr(GetColumnName(EnumColumns.Batchno))
                        If IsDBNull(dr(GetColumnName(EnumColumns.Discount))) = False Then ItemObj.Discount = dr(GetColumnName(EnumColumns.Discount))
                        If IsDBNull(dr(GetColumnName(EnumColumns.Discountprecentage))) = False Then ItemObj.Discountprecentage = dr(GetColumnName(EnumColumns.Discountprecentage))
                        If IsDBNull(dr(GetColumnName(EnumColumns.Remarks))) = False Then ItemObj.Remarks = dr(GetColumnName(EnumColumns.Remarks))
                        If IsDBNull(dr(GetColumnName(EnumColumns.Qty2in))) = False Then ItemObj.Qty2in = dr(GetColumnName(EnumColumns.Qty2in))
                        If IsDBNull(dr(GetColumnName(EnumColumns.Qty2out))) = False Then ItemObj.Qty2out = dr(GetColumnName(EnumColumns.Qty2out))
                        If IsDBNull(dr(GetColumnName(EnumColumns.Relateditem))) = False Then ItemObj.Relateditem = dr(GetColumnName(EnumColumns.Relateditem))
                        If IsDBNull(dr(GetColumnName(EnumColumns.Packsize))) = False Then ItemObj.Packsize = dr(GetColumnName(EnumColumns.Packsize))
                        If IsDBNull(dr(GetColumnName(EnumColumns.Packcode))) = False Then ItemObj.Packcode = dr(GetColumnName(EnumColumns.Packcode))
                        If IsDBNull(dr(GetColumnName(EnumColumns.Worker))) = False Then ItemObj.Worker = dr(GetColumnName(EnumColumns.Worker))
                        If IsDBNull(dr(GetColumnName(EnumColumns.Avgbprice))) = False Then ItemObj.Avgbprice = dr(GetColumnName(EnumColumns.Avgbprice))
                        If IsDBNull(dr(GetColumnName(EnumColumns.Servernow))) = False Then ItemObj.Servernow = dr(GetColumnName(EnumColumns.Servernow))
                        If IsDBNull(dr(GetColumnName(EnumColumns.Rentalcontract))) = False Then ItemObj.Rentalcontract = dr(GetColumnName(EnumColumns.Rentalcontract))
                        If IsDBNull(dr(GetColumnName(EnumColumns.LinkedTransType))) = False Then ItemObj.LinkedTransType = dr(GetColumnName(EnumColumns.LinkedTransType))
                        If IsDBNull(dr(GetColumnName(EnumColumns.LinkedTransID))) = False Then ItemObj.LinkedTransID = dr(GetColumnName(EnumColumns.LinkedTransID))
                        If IsDBNull(dr(GetColumnName(EnumColumns.C1))) = False Then ItemObj.C1 = dr(GetColumnName(EnumColumns.C1))
                        If IsDBNull(dr(GetColumnName(EnumColumns.C2))) = False Then ItemObj.C2 = dr(GetColumnName(EnumColumns.C2))
                    End If
                    dr.Close()
                    dr = Nothing
                    Con.Close()
                Catch ex As Exception
                    LogError(ex, " :: Itemmoves.LoadItem")
                    ItemObj = Nothing
                End Try
            End Using
        End Using
        ' This runs after the Using blocks, so a failed load with UpdateInternalObj True replaces
        ' the cache with Nothing, and the next getter reloads.
        If UpdateInternalObj Then DataObj = ItemObj
        Return ItemObj
    End Function


    ''' <summary>
    ''' Inserts a new row when Serial is 0; otherwise it updates every column of the row with that
    ''' Serial. It returns a SaveResult carrying the row's serial. Every column is written, so a
    ''' caller changing one field must pass all the others with their current values, for example
    ''' taken from LoadItem. With a caller's transaction, errors come back in the result rather than
    ''' being thrown, so the caller must check it before committing. The cached row in DataObj is
    ''' not touched.
    ''' </summary>
    Public Function SaveData(Serial As Integer, Movedate As Integer, Store As Integer, Itemcode As Integer, Qtyin As Decimal, Qtyout As Decimal, Price As Decimal, Document As Integer, Posdoc As Integer, Movecode As Integer, Salestaxes As Decimal, Movetext As String, Addvalue As Decimal, Batchno As String, Discount As Decimal, Discountprecentage As Decimal, Remarks As String, Qty2in As Decimal, Qty2out As Decimal, Relateditem As Integer, Packsize As Decimal, Packcode As Integer, Worker As Integer, Avgbprice As Decimal, Servernow As Date, Rentalcontract As Integer, LinkedTransType As Integer, LinkedTransID As Integer, C1 As Integer, C2 As Integer, Optional ByRef DBTrans As SqlTransaction = Nothing) As SoftexDAO.SaveResult
        Dim SqlConn As SqlConnection = Nothing
        Dim Out_ As New SaveResult()
        ' ExternalTrans decides who owns the connection: only when it is False does this method
        ' open, close and dispose it.
        Dim ExternalTrans As Boolean = False
        If IsNothing(DBTrans) Then
            SqlConn = New SqlConnection(ConStr)
        Else
            SqlConn = DBTrans.Connection
            ExternalTrans = True
        End If
        Dim SqlStr As New StringBuilder()
        ' Serial 0 selects the insert. Its trailing set @newcode=@@identity hands the new identity
        ' value back through the output parameter added below.
        If Serial = 0 Then
            SqlStr.Append("Insert Into Itemmoves ([" & GetColumnName(EnumColumns.Movedate) & "],[" & GetColumnName(EnumColumns.Store) & "],[" & GetColumnName(EnumColumns.Itemcode) & "],[" & GetColumnName(EnumColumns.Qtyin) & "],[" & GetColumnName(EnumColumns.Qtyout) & "],[" & GetColumnName(EnumColumns.Price) & "],[" & GetColumnName(EnumColumns.Document) & "],[" & GetColumnName(EnumColumns.Posdoc) & "],[" & GetColumnName(EnumColumns.Movecode) & "],[" & GetColumnName(EnumColumns.Salestaxes) & "],[" & GetColumnName(EnumColumns.Movetext) & "],[" & GetColumnName(EnumColumns.Addvalue) & "],[" & GetColumnName(EnumColumns.Batchno) & "],[" & GetColumnName(EnumColumns.Discount) & "],[" & GetColumnName(EnumColumns.Discountprecentage) & "],[" & GetColumnName(EnumColumns.Remarks) & "],[" & GetColumnName(EnumColumns.Qty2in) & "],[" & GetColumnName(EnumColumns.Qty2out) & "],[" & GetColumnName(EnumColumns.Relateditem) & "],[" & GetColumnName(EnumColumns.Packsize) & "],[" & GetColumnName(EnumColumns.Packcode) & "],[" & GetColumnName(EnumColumns.Worker) & "],[" & GetColumnName(EnumColumns.Avgbprice) & "],[" & GetColumnName(EnumColumns.Servernow) & "],[" & GetColumnName(EnumColumns.Rentalcontract) & "],[" & GetColumnName(EnumColumns.LinkedTransType) & "],[" & GetColumnName(EnumColumns.LinkedTransID) & "],[" & GetColumnName(EnumColumns.C1) & "],[" & GetColumnName(EnumColumns.C2) & "]) Values (@Movedate,@Store,@Itemcode,@Qtyin,@Qtyout,@Price,@Document,@Posdoc,@Movecode,@Salestaxes,@Movetext,@Addvalue,@Batchno,@Discount,@Discountprecentage,@Remarks,@Qty2in,@Qty2out,@Relateditem,@Packsize,@Packcode,@Worker,@Avgbprice,@Servernow,@Rentalcontract,@LinkedTransType,@LinkedTransID,@C1,@C2) set @newcode=@@identity")
        Else

            ' The update matches on Serial only. If no row has that Serial, nothing changes and
            ' the result still reports Success, since the affected-row count is not checked.
            SqlStr.Append("UPDATE Itemmoves SET [" & GetColumnName(EnumColumns.Movedate) & "]= @Movedate,[" & GetColumnName(EnumColumns.Store) & "]= @Store,[" & GetColumnName(EnumColumns.Itemcode) & "]= @Itemcode,[" & GetColumnName(EnumColumns.Qtyin) & "]= @Qtyin,[" & GetColumnName(EnumColumns.Qtyout) & "]= @Qtyout,[" & GetColumnName(EnumColumns.Price) & "]= @Price,[" & GetColumnName(EnumColumns.Document) & "]= @Document,[" & GetColumnName(EnumColumns.Posdoc) & "]= @Posdoc,[" & GetColumnName(EnumColumns.Movecode) & "]= @Movecode,[" & GetColumnName(EnumColumns.Salestaxes) & "]= @Salestaxes,[" & GetColumnName(EnumColumns.Movetext) & "]= @Movetext,[" & GetColumnName(EnumColumns.Addvalue) & "]= @Addvalue,[" & GetColumnName(EnumColumns.Batchno) & "]= @Batchno,[" & GetColumnName(EnumColumns.Discount) & "]= @Discount,[" & GetColumnName(EnumColumns.Discountprecentage) & "]= @Discountprecentage,[" & GetColumnName(EnumColumns.Remarks) & "]= @Remarks,[" & GetColumnName(EnumColumns.Qty2in) & "]= @Qty2in,[" & GetColumnName(EnumColumns.Qty2out) & "]= @Qty2out,[" & GetColumnName(EnumColumns.Relateditem) & "]= @Relateditem,[" & GetColumnName(EnumColumns.Packsize) & "]= @Packsize,[" & GetColumnName(EnumColumns.Packcode) & "]= @Packcode,[" & GetColumnName(EnumColumns.Worker) & "]= @Worker,[" & GetColumnName(EnumColumns.Avgbprice) & "]= @Avgbprice,[" & GetColumnName(EnumColumns.Servernow) & "]= @Servernow,[" & GetColumnName(EnumColumns.Rentalcontract) & "]= @Rentalcontract,[" & GetColumnName(EnumColumns.LinkedTransType) & "]= @LinkedTransType,[" & GetColumnName(EnumColumns.LinkedTransID) & "]= @LinkedTransID,[" & GetColumnName(EnumColumns.C1) & "]= @C1,[" & GetColumnName(EnumColumns.C2) & "]= @C2 where Serial=@Serial")
        End If

        Using Command As New SqlCommand(SqlStr.ToString, SqlConn)
            SqlStr = Nothing
            Command.CommandType = CommandType.Text
            With Command.Parameters
                ' @Serial is added for both branches, though the insert text does not use it.
                ' Parameter names are built from GetColumnName, while the placeholders in the SQL
                ' above are literal text, so renaming a column in GetColumnName means changing
                ' both together.
                .AddWithValue("@" & GetColumnName(EnumColumns.Serial), Serial)
                .AddWithValue("@" & GetColumnName(EnumColumns.Movedate), Movedate)
                .AddWithValue("@" & GetColumnName(EnumColumns.Store), Store)
                .AddWithValue("@" & GetColumnName(EnumColumns.Itemcode), Itemcode)
                .AddWithValue("@" & GetColumnName(EnumColumns.Qtyin), Qtyin)
                .AddWithValue("@" & GetColumnName(EnumColumns.Qtyout), Qtyout)
                .AddWithValue("@" & GetColumnName(EnumColumns.Price), Price)
                .AddWithValue("@" & GetColumnName(EnumColumns.Document), Document)
                .AddWithValue("@" & GetColumnName(EnumColumns.Posdoc), Posdoc)
                .AddWithValue("@" & GetColumnName(EnumColumns.Movecode), Movecode)
                .AddWithValue("@" & GetColumnName(EnumColumns.Salestaxes), Salestaxes)
                .AddWithValue("@" & GetColumnName(EnumColumns.Movetext), Movetext)
                .AddWithValue("@" & GetColumnName(EnumColumns.Addvalue), Addvalue)
                .AddWithValue("@" & GetColumnName(EnumColumns.Batchno), Batchno)
                .AddWithValue("@" & GetColumnName(EnumColumns.Discount), Discount)
                .AddWithValue("@" & GetColumnName(EnumColumns.Discountprecentage), Discountprecentage)
                .AddWithValue("@" & GetColumnName(EnumColumns.Remarks), Remarks)
                .AddWithValue("@" & GetColumnName(EnumColumns.Qty2in), Qty2in)
                .AddWithValue("@" & GetColumnName(EnumColumns.Qty2out), Qty2out)
                .AddWithValue("@" & GetColumnName(EnumColumns.Relateditem), Relateditem)
                .AddWithValue("@" & GetColumnName(EnumColumns.Packsize), Packsize)
                .AddWithValue("@" & GetColumnName(EnumColumns.Packcode), Packcode)
                .AddWithValue("@" & GetColumnName(EnumColumns.Worker), Worker)
                .AddWithValue("@" & GetColumnName(EnumColumns.Avgbprice), Avgbprice)
                .AddWithValue("@" & GetColumnName(EnumColumns.Servernow), Servernow)
                .AddWithValue("@" & GetColumnName(EnumColumns.Rentalcontract), Rentalcontract)
                .AddWithValue("@" & GetColumnName(EnumColumns.LinkedTransType), LinkedTransType)
                .AddWithValue("@" & GetColumnName(EnumColumns.LinkedTransID), LinkedTransID)
                .AddWithValue("@" & GetColumnName(EnumColumns.C1), C1)
                .AddWithValue("@" & GetColumnName(EnumColumns.C2), C2)
                ' SQL Server fills this after the insert; on the update path it is never read.
                .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output
            End With

            If ExternalTrans Then Command.Transaction = DBTrans

            Try
                ' Only a connection this method created is opened and closed; a transaction's
                ' connection is already open and stays open.
                If Not ExternalTrans Then SqlConn.Open()
                Command.ExecuteNonQuery()
                ' The output value replaces the argument, so the result carries the new identity
                ' for an insert and the passed serial for an update.
                If Serial = 0 Then Serial = Command.Parameters("@newcode").Value
                If Not ExternalTrans Then SqlConn.Close()
                Out_.Finish(Serial, SoftexDAO.Result.Success, "")
            Catch Ex As SqlClient.SqlException
                LogError(Ex, " ::Itemmoves.SaveData")
                ' SQL Server error 2601 is a duplicate key in a unique index, and it is reported
                ' as SavedBefore rather than as a general error. In both cases the result's serial
                ' is 0.
                If Ex.Number = 2601 Then
                    Out_.Finish(0, SoftexDAO.Result.SavedBefore, "")
                Else
                    Out_.Finish(0, SoftexDAO.Result.Error_, "")
                End If
            Catch Ex As Exception
                LogError(Ex, " ::Itemmoves.SaveData")
                Out_.Finish(0, SoftexDAO.Result.Error_, "")
            Finally
                ' Disposing in Finally releases this method's own connection on both success and
                ' failure; a caller's connection is never closed here.
                If Not ExternalTrans Then SqlConn.Dispose()
            End Try
        End Using
        Return Out_
    End Function


    ''' <summary>
    ''' Only two outcomes: with a caller's transaction, DeleteItem throws instead of returning
    ''' Error_.
    ''' </summary>
    Public Enum EnumDeleteItemmove
        Error_ = 0
        Success = 1
    End Enum

    ''' <summary>
    ''' Deletes the row with this Serial. Without a transaction, it opens its own connection and
    ''' returns Error_ on failure. With one, it joins it and, after logging, throws a plain
    ''' Exception, so an enclosing batch stops and rolls back. A Serial that matches no row still
    ''' returns Success. The cached row is not cleared, so if that row was cached, a getter for the
    ''' deleted Serial still returns its old values.
    ''' </summary>
    Public Function DeleteItem(Serial As Integer, Optional ByRef DBTrans As SqlTransaction = Nothing) As EnumDeleteItemmove
        Dim SqlConn As SqlConnection = Nothing
        Dim ExternalTrans As Boolean = False
        If IsNothing(DBTrans) Then
            SqlConn = New SqlConnection(ConStr)
        Else
            SqlConn = DBTrans.Connection
            ExternalTrans = True
        End If
        Using Command As New SqlCommand("DELETE FROM Itemmoves WHERE Serial=@Serial", SqlConn)
            Command.CommandType = CommandType.Text
            With Command.Parameters
                .AddWithValue("@Serial", Serial)
            End With

            Try
                If ExternalTrans = True Then
                    Command.Transaction = DBTrans
                Else
                    SqlConn.Open()
                End If

                Command.ExecuteNonQuery()
                If Not ExternalTrans Then SqlConn.Close()
                Return EnumDeleteItemmove.Success
            Catch Ex As Exception
                LogError(Ex, " ::Itemmoves.DeleteItem")
                If ExternalTrans Then
                    ' The new exception carries no message; the cause is only in the log written
                    ' just above.
                    Throw New Exception()
                Else
                    Return EnumDeleteItemmove.Error_
                End If
            Finally
                If Not ExternalTrans Then SqlConn.Dispose()
            End Try
        End Using
    End Function


    ''' <summary>
    ''' Deletes every Serial in the list as one unit. Without a caller's transaction, it opens a
    ''' connection, begins a transaction and passes it to DeleteItem, which then throws on any
    ''' failure, so all deletes roll back and False is returned. With a caller's transaction, any
    ''' failure is rethrown as a plain Exception and the caller must roll back. An empty list
    ''' commits an empty transaction and returns True.
    ''' </summary>
    Public Function DeleteSomeItems(Serials As List(Of Integer), Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean
        Dim Out_ As Boolean = False
        Dim SqlConn As SqlConnection = Nothing
        Dim ExternalTrans As Boolean = False

        If IsNothing(DBTrans) Then
            SqlConn = New SqlConnection(ConStr)
        Else
            SqlConn = DBTrans.Connection
            ExternalTrans = True
        End If

        Try
            If ExternalTrans = False Then
                SqlConn.Open()
                ' DBTrans is ByRef, so a caller who passed a variable holding Nothing holds this
                ' method's transaction during the call. It is set back to Nothing once committed or
                ' rolled back.
                DBTrans = SqlConn.BeginTransaction
            End If

            For Each Serial In Serials
                ' DBTrans is set by this point in both modes, so DeleteItem runs in its
                ' transaction mode and throws rather than returning Error_; the test here turns
                ' any other result into the same failure path.
                If DeleteItem(Serial, DBTrans) <> EnumDeleteItemmove.Success Then Throw New Exception()
            Next

            If ExternalTrans = False Then
                DBTrans.Commit()
                DBTrans = Nothing
                SqlConn.Close()
            End If
            Out_ = True
        Catch ex As Exception
            LogError(ex, " ::Itemmoves.DeleteSomeItems")
            Out_ = False
            If ExternalTrans = True Then
                ' Rethrowing leaves the caller's transaction open and uncommitted, and the
                ' original exception is only in the log.
                Throw New Exception()
            Else
                If IsNothing(DBTrans) = False Then
                    ' This guard covers a failure in Open, which happens before any transaction
                    ' exists.
                    DBTrans.Rollback()
                    DBTrans = Nothing
                End If
                SqlConn.Dispose()
            End If
        End Try
        Return Out_
    End Function


    ''' <summary>
    ''' Deletes all rows matched by Filters. It first selects their Serial values through
    ''' GetDataTable, using the same transaction, then hands that list to the other DeleteSomeItems.
    ''' With a caller's transaction, both steps run inside it. Without one, the select runs on its
    ''' own connection, and only the deletes share the transaction begun by the list overload.
    ''' </summary>
    Public Function DeleteSomeItems(Filters As List(Of Criteria), Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean
        Dim Out_ As Boolean = False
        Dim Cols As New List(Of EnumColumns)
        Cols.Add(EnumColumns.Serial)   'Set The Primary Column At the top ..! its required to delete rows !
        Dim Serials As New List(Of Integer)
        ' Only Serial is selected. The fixed Serial<>0 condition in GetDataTable means a row with
        ' serial 0 is never deleted this way. Without a transaction, a failed select returns a
        ' DataSet with no tables; with one, it throws.
        Dim Ds As DataSet = GetDataTable(Cols, Filters, , , , , , DBTrans)
        ' An empty match still produces one table, so it passes this test, deletes nothing and
        ' returns True.
        If Ds.Tables.Count = 0 Then Return False
        For Each Dr As DataRow In Ds.Tables(0).Rows
            Serials.Add(Dr(GetColumnName(EnumColumns.Serial)))
        Next

        If DeleteSomeItems(Serials, DBTrans) = True Then
            Out_ = True
        Else
            'Do nothing
        End If
        Return Out_
    End Function

    ''' <summary>
    ''' Builds and runs one SELECT over Itemmoves for the given columns and filters, and returns a
    ''' DataSet whose tables are named d0, d1 and so on. Without RowNumber it is a plain select with
    ''' optional TOP, GROUP BY and ORDER BY, giving table d0. With RowNumber enabled, a common table
    ''' expression numbers the rows: d0 holds the requested page ordered by RowNumber, and d1 holds
    ''' one row with RowsCount, the total before paging. Filter values go in as parameters collected
    ''' by Getfilters; column names and numbers are written into the text.
    ''' </summary>
    Public Function GetDataTable(
                               Cols As List(Of EnumColumns), Filters As List(Of Criteria),
                               Optional ByVal RowNumber As RangeInfo = Nothing,
                               Optional ResultsCount As Integer = 0,
                               Optional SortColumns As List(Of SortColumn) = Nothing,
                               Optional RandomResults As Boolean = False,
                               Optional GroupBy As List(Of EnumColumns) = Nothing,
                               Optional ByRef DBTrans As SqlTransaction = Nothing) As DataSet
        Dim SqlStr As New StringBuilder()
        Dim PList As New List(Of SqlParameter)
        Dim FirstRow_Is_Rownumber As Boolean = False
        ' RowNumber switches the shape of the whole statement, so the steps below branch on this
        ' flag.
        If IsNothing(RowNumber) = False AndAlso RowNumber.Enable = True Then FirstRow_Is_Rownumber = True

        With SqlStr
            ' In paging mode TOP is not put inside the numbered query; it is applied to the outer
            ' select further down, after the RowNumber range.
            If FirstRow_Is_Rownumber Then
                .Append("with tbl as (select ")
            Else
                .Append("select ")
                If ResultsCount > 0 Then
                    .Append(" top ").Append(ResultsCount).Append(" ")
                End If
            End If

            ' Each column is followed by a comma. In paging mode the Row_number expression comes
            ' next; otherwise the last comma is removed below. Cols must hold at least one column,
            ' or the statement is not valid SQL and the fill fails.
            For Each col In Cols
                .Append(GetColumnName(col)).Append(",")
            Next

            If FirstRow_Is_Rownumber Then
                ' Row_number needs an ORDER BY of its own. It comes from SortColumns when any are
                ' given. Otherwise it is Serial, or the first selected column when grouping leaves
                ' Serial out, since a grouped query can only order by grouped columns.
                .Append("Row_number() over ( order by ")
                Dim priCol As Boolean = True
                If IsNothing(SortColumns) = False Then
                    If SortColumns.Count > 0 Then
                        ' GetSortQuery returns text starting with " order by ", so cutting that
                        ' prefix leaves just the column list. Example: Movedate descending gives
                        ' [Movedate] desc here. RandomResults adds ,newid(), so rows with equal
                        ' sort keys are numbered in random order.
                        .Append(GetSortQuery(SortColumns, RandomResults).Substring(" order by ".Length))
                    Else
                        priCol = False
                    End If
                Else
                    priCol = False
                End If

                If priCol = False Then
                    'Get the Primary Column
                    Dim ColNames() As String = System.Enum.GetNames(GetType(EnumColumns))
                    For cId = 0 To ColNames.Length - 1
                        ' Serial may order the numbering only when there is no GroupBy or the
                        ' GroupBy includes Serial.
                        If ColNames(cId).ToLower = "serial" AndAlso (IsNothing(GroupBy) OrElse GroupBy.Count = 0 OrElse GroupBy.Contains(EnumColumns.Serial)) Then
                            .Append("serial")
                            priCol = True
                            Exit For
                        End If
                    Next
                    ' This fallback applies when grouping excludes Serial: the first selected
                    ' column orders the numbering, so it must itself be one of the grouped
                    ' columns.
                    If priCol = False Then .Append(GetColumnName(Cols(0)))
                End If

                ' RowNumber is the column name that the outer selects below filter and order on.
                .Append(") as 'RowNumber'")
            Else
                ' Plain mode removes the comma left after the last column.
                .Remove(.Length - 1, 1)
            End If

            ' The fixed Serial<>0 condition lets every criterion begin with its own and or or
            ' connector. Example without paging: Cols Serial and Store give select Serial,Store
            ' From [itemmoves] where Serial<>0, followed by the criteria text.
            .Append(" From [itemmoves] where " & GetColumnName(EnumColumns.Serial) & "<>0 ")
            ' Getfilters appends the criteria text and adds every parameter it needs to PList,
            ' which is attached to the command below.
            .Append(Getfilters(Filters, PList))
            ' GROUP BY comes before ORDER BY in plain mode, and inside the numbered query in
            ' paging mode. Every selected column must then be grouped, or the query fails.
            If IsNothing(GroupBy) = False AndAlso GroupBy.Count > 0 Then
                .Append(" Group by ")
                For Each gCol In GroupBy
                    .Append(GetColumnName(gCol)).Append(",")
                Next
                .Remove(.Length - 1, 1)
            End If
            If FirstRow_Is_Rownumber = False Then
                ' In plain mode the ORDER BY from GetSortQuery closes the statement. It is empty
                ' when neither sort columns nor RandomResults are given, and SQL Server then
                ' chooses the row order.
                .Append(GetSortQuery(SortColumns, RandomResults))
            Else
                .Append(")select ")
                ' tempStr captures everything so far, the full with tbl as (...) select prefix, so
                ' the count statement can repeat the same numbered query.
                Dim tempStr As String = .ToString
                If ResultsCount > 0 Then
                    .Append(" top ").Append(ResultsCount)
                End If
                .Append(" * from tbl")
                If RowNumber.Enable Then
                    ' The bounds are converted with CInt and written into the text, and BETWEEN
                    ' includes both ends. Example: FromValue 11 and ToValue 20 return rows
                    ' numbered 11 to 20, the second page of ten.
                    .Append(" where RowNumber between ").Append(CInt(RowNumber.FromValue)).Append(" and ").Append(CInt(RowNumber.ToValue))
                End If
                .Append(" order by RowNumber")
                ' A second statement in the same batch repeats the numbered query and counts it;
                ' the shared @f parameters serve both statements. The count ignores the page range
                ' and TOP, so it is the total number of matching rows.
                .Append(";").Append(tempStr).Append(" count(*) as RowsCount from tbl")
                tempStr = Nothing
            End If
        End With

        ' The DataSet is named D; the tables inside it are renamed after the fill.
        Dim Out_ As New DataSet("D")
        Dim SqlConn As SqlConnection = Nothing
        Dim ExternalTrans As Boolean = False
        If IsNothing(DBTrans) Then
            SqlConn = New SqlConnection(ConStr)
        Else
            SqlConn = DBTrans.Connection
            ExternalTrans = True
        End If
        Using Command As New SqlCommand(SqlStr.ToString, SqlConn)
            SqlStr = Nothing

            If PList.Count > 0 Then
                For Each P In PList
                    ' The parameters are moved onto the command once; PList is not used after
                    ' this.
                    Command.Parameters.Add(P)
                Next
                PList.Clear()
            End If
            PList = Nothing

            ' The command joins a caller's transaction and uses its already open connection; with
            ' this method's own closed connection, Fill opens and closes it itself.
            If Not IsNothing(DBTrans) Then
                Command.Transaction = DBTrans
            End If

            Using Da As New SqlDataAdapter(Command)
                Try
                    Da.Fill(Out_)
                    For i = 0 To Out_.Tables.Count - 1
                        ' Fill names the tables Table, Table1 and so on; renaming them d0, d1
                        ' gives callers fixed names for the page and the count.
                        Out_.Tables(i).TableName = "d" & i
                    Next
                Catch ex As Exception
                    LogError(ex, " ::Itemmoves.GetDataTable")
                    ' With a transaction, the error is rethrown with the full original text as its
                    ' message, so the caller can roll back. Without one, an empty or partial
                    ' DataSet is returned, and callers must check the table count.
                    If Not IsNothing(DBTrans) Then
                        Throw New Exception(ex.ToString)
                    End If
                End Try
            End Using
        End Using
        Return Out_

    End Function


    ''' <summary>
    ''' Writes every changed row of Tablex back in one transaction: Added rows are inserted,
    ''' Modified rows are updated by PrimaryColumn, and Deleted rows are removed by their original
    ''' Serial. Only the columns in Columns are sent; columns left out get whatever the table
    ''' supplies. New identity values are written into each inserted row's Serial column, which the
    ''' table therefore needs. Rows keep their RowState afterwards, since AcceptChanges is not
    ''' called here. Returns True on success. On failure its own transaction is rolled back and
    ''' False is returned; a caller's transaction gets a rethrow instead.
    ''' </summary>
    Public Function UpdateDataTable(ByRef Tablex As DataTable, Columns As List(Of EnumColumns), PrimaryColumn As EnumColumns, Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean
        Dim Out_ As Boolean = False

        'Insert Part
        Dim SqlStr_Ins As New StringBuilder("Insert Into Itemmoves (")
        Dim SqlStr_Upd As New StringBuilder("Update Itemmoves set ")
        Dim temp1 As New StringBuilder

        ' Both statements are built once from the same column list and reused for every row.
        ' Example for Store and Qtyin: Insert Into Itemmoves ([Store],[Qtyin]) values
        ' (@Store,@Qtyin); set @newcode=@@identity, and Update Itemmoves set
        ' Store=@Store,Qtyin=@Qtyin where Serial=@Serial.
        For Each Col In Columns
            SqlStr_Ins.Append("[").Append(GetColumnName(Col)).Append("]").Append(",")
            ' temp1 collects the values list. A comma is written before each name after the first,
            ' so this list needs no trimming.
            If temp1.Length <> 0 Then temp1.Append(",")
            temp1.Append("@").Append(GetColumnName(Col))
            SqlStr_Upd.Append(GetColumnName(Col)).Append("=@").Append(GetColumnName(Col)).Append(",")
        Next
        ' Trims the trailing comma left by the loop; the update text is trimmed the same way
        ' below.
        SqlStr_Ins.Remove(SqlStr_Ins.Length - 1, 1)
        SqlStr_Ins.Append(") values (").Append(temp1.ToString).Append("); set @newcode=@@identity")
        temp1 = Nothing

        SqlStr_Upd.Remove(SqlStr_Upd.Length - 1, 1)
        SqlStr_Upd.Append(" where ").Append(GetColumnName(PrimaryColumn)).Append("=@").Append(GetColumnName(PrimaryColumn))

        Dim SqlConn As SqlConnection = Nothing
        Dim ExternalTrans As Boolean = False
        If IsNothing(DBTrans) Then
            SqlConn = New SqlConnection(ConStr)
        Else
            SqlConn = DBTrans.Connection
            ExternalTrans = True
        End If
        Using Command As New SqlCommand("", SqlConn)
            Try
                ' Without a caller's transaction, this method opens the connection and begins a
                ' transaction on it. DBTrans is ByRef, so the caller's variable holds that
                ' transaction during the call; it is set back to Nothing once committed or rolled
                ' back.
                If ExternalTrans = False Then
                    SqlConn.Open()
                    DBTrans = SqlConn.BeginTransaction
                End If
                ' Set once on the reused command, with either the caller's transaction or the one
                ' just begun.
                Command.Transaction = DBTrans

                ' Rows are processed in table order. The first failure stops the loop, and in the
                ' own-transaction case the rollback undoes everything already sent.
                For Each dr As DataRow In Tablex.Rows
                    Select Case dr.RowState
                        Case DataRowState.Added, DataRowState.Modified
                            If dr.RowState = DataRowState.Added Then
                                Command.CommandText = SqlStr_Ins.ToString
                            Else
                                Command.CommandText = SqlStr_Upd.ToString
                            End If

                            With Command.Parameters
                                ' The command is shared across rows, so the previous row's
                                ' parameters are cleared before this row's are added.
                                .Clear()
                                For Each Col In Columns
                                    ' DBNull values in the row are sent as SQL NULL.
                                    .AddWithValue("@" & GetColumnName(Col), dr(GetColumnName(Col)))
                                Next

                                If dr.RowState = DataRowState.Added Then
                                    .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output
                                Else
                                    ' The key parameter is added after the column parameters,
                                    ' under the name the where clause uses.
                                    .AddWithValue("@" & GetColumnName(PrimaryColumn), dr(GetColumnName(PrimaryColumn)))
                                End If
                            End With

                            Command.ExecuteNonQuery()
                            If dr.RowState = DataRowState.Added Then
                                ' The identity from @@identity is written back into the row, so
                                ' the caller sees the new Serial.
                                dr(GetColumnName(EnumColumns.Serial)) = Command.Parameters("@newcode").Value
                            End If
                            Exit Select
                        Case DataRowState.Deleted
                            ' A deleted row's current values cannot be read, so its Original
                            ' version supplies the Serial. DBTrans is never Nothing here, so
                            ' DeleteItem joins the transaction and throws on failure; that reaches
                            ' the Catch below even though its return value is ignored.
                            DeleteItem(dr(GetColumnName(EnumColumns.Serial), DataRowVersion.Original), DBTrans)
                            Exit Select
                        ' Unchanged and Detached rows are skipped.
                        Case Else
                            'Do nothing
                    End Select
                Next
                If ExternalTrans = False Then
                    DBTrans.Commit()
                    DBTrans = Nothing
                    SqlConn.Close()
                End If
                Out_ = True
            Catch ex As Exception
                LogError(ex, " ::Itemmoves.UpdateDataTable")
                Out_ = False
                If ExternalTrans = True Then
                    ' As in DeleteSomeItems, the caller's transaction stays open, and only the log
                    ' holds the cause.
                    Throw New Exception()
                Else
                    If IsNothing(DBTrans) = False Then
                        DBTrans.Rollback()
                        DBTrans = Nothing
                    End If
                    SqlConn.Dispose()
                End If
            End Try
        End Using
        Return Out_
    End Function

    ''' <summary>
    ''' Runs GetDataTable without a transaction and turns each row of its first table into an
    ''' itemmoveInfo, copying only the columns listed in Cols; the other fields keep their defaults.
    ''' On any failure, including a DataSet with no tables, it logs and returns Nothing rather than
    ''' an empty list. With RowNumber enabled only the page in d0 is used, and the total in d1 is
    ''' dropped. RandomResults is always left False here.
    ''' </summary>
    Public Function GetListDataObj(Cols As List(Of EnumColumns), Filters As List(Of Criteria),
                            Optional ByVal RowNumber As SoftexDAO.RangeInfo = Nothing,
                            Optional ResultsCount As Integer = 0,
                            Optional SortColumns As List(Of SortColumn) = Nothing,
                            Optional GroupBy As List(Of EnumColumns) = Nothing) As List(Of itemmoveInfo)

        Dim Out_ As New List(Of itemmoveInfo)

        Dim Ds As DataSet
        Try
            Ds = GetDataTable(Cols, Filters, RowNumber, ResultsCount, SortColumns, , GroupBy)
            Dim ObjTemp As itemmoveInfo
            ' Tables(0) throws on a DataSet with no tables, and the Catch turns that into Nothing.
            For Each Dr As DataRow In Ds.Tables(0).Rows
                ObjTemp = New itemmoveInfo()
                For Each Col As EnumColumns In Cols
                    ' Only columns present in Cols are read, and each one exists in the row
                    ' because GetDataTable selected it. A member without a Case here, such as
                    ' NoColumnName, is skipped without notice.
                    Select Case Col
                        Case EnumColumns.Serial
                            If IsDBNull(Dr(GetColumnName(Col))) = False Then ObjTemp.Serial = Dr(GetColumnName(Col))
                            Exit Select
                        Case EnumColumns.Movedate
                            If IsDBNull(Dr(GetColumnName(Col))) = False Then ObjTemp.Movedate = Dr(GetColumnName(Col))
                            Exit Select
                        Case EnumColumns.Store
                            If IsDBNull(Dr(GetColumnName(Col))) = False Then ObjTemp.Store = Dr(GetColumnName(Col))
                            Exit Select
                        Case EnumColumns.Itemcode
                            If IsDBNull(Dr(GetColumnName(Col))) = False Then ObjTemp.Itemcode = Dr(GetColumnName(Col))
                            Exit Select
                        Case EnumColumns.Qtyin
                            If IsDBNull(Dr(GetColumnName(Col))) = False Then ObjTemp.Qtyin = Dr(GetColumnName(Col))
                            Exit Select
                        Case EnumColumns.Qtyout
                            If IsDBNull(Dr(GetColumnName(Col))) = False Then ObjTemp.Qtyout = Dr(GetColumnName(Col))
                            Exit Select
                        Case EnumColumns.Price
                            If IsDBNull(Dr(GetColumnName(Col))) = False Then ObjTemp.Price = Dr(GetColumnName(Col))
                            Exit Select
                        Case EnumColumns.Document
                            If IsDBNull(Dr(GetColumnName(Col))) = False Then ObjTemp.Document = Dr(GetColumnName(Col))
                            Exit Select
                        Case EnumColumns.Posdoc
                            If IsDBNull(Dr(GetColumnName(Col))) = False Then ObjTemp.Posdoc = Dr(GetColumnName(Col))
                            Exit Select
                        Case EnumColumns.Movecode
                            If IsDBNull(Dr(GetColumnName(Col))) = False Then ObjTemp.Movecode = Dr(GetColumnName(Col))
                            Exit Select
                        Case EnumColumns.Salestaxes
                            If IsDBNull(Dr(GetColumnName(Col))) = False Then ObjTemp.Salestaxes = Dr(GetColumnName(Col))
                            Exit Select
                        Case EnumColumns.Movetext
                            If IsDBNull(Dr(GetColumnName(Col))) = False Then ObjTemp.Movetext = Dr(GetColumnName(Col))
                            Exit Select
                        Case EnumColumns.Addvalue
                            If IsDBNull(Dr(GetColumnName(Col))) = False Then ObjTemp.Addvalue = Dr(GetColumnName(Col))
                            Exit Select
                        Case EnumColumns.Batchno
                            If IsDBNull(Dr(GetColumnName(Col))) = False Then ObjTemp.Batchno = Dr(GetColumnName(Col))
                            Exit Select
                        Case EnumColumns.Discount
                            If IsDBNull(Dr(GetColumnName(Col))) = False Then ObjTemp.Discount = Dr(GetColumnName(Col))
                            Exit Select
                        Case EnumColumns.Discountprecentage
                            If IsDBNull(Dr(GetColumnName(Col))) = False Then ObjTemp.Discountprecentage = Dr(GetColumnName(Col))
                            Exit Select
                        Case EnumColumns.Remarks
                            If IsDBNull(Dr(GetColumnName(Col))) = False Then ObjTemp.Remarks = Dr(GetColumnName(Col))
                            Exit Select
                        Case EnumColumns.Qty2in
                            If IsDBNull(Dr(GetColumnName(Col))) = False Then ObjTemp.Qty2in = Dr(GetColumnName(Col))
                            Exit Select
                        Case EnumColumns.Qty2out
                            If IsDBNull(Dr(GetColumnName(Col))) = False Then ObjTemp.Qty2out = Dr(GetColumnName(Col))
                            Exit Select
                        Case EnumColumns.Relateditem
                            If IsDBNull(Dr(GetColumnName(Col))) = False Then ObjTemp.Relateditem = Dr(GetColumnName(Col))
                            Exit Select
                        Case EnumColumns.Packsize
                            If IsDBNull(Dr(GetColumnName(Col))) = False Then ObjTemp.Packsize = Dr(GetColumnName(Col))
                            Exit Select
                        Case EnumColumns.Packcode
                            If IsDBNull(Dr(GetColumnName(Col))) = False Then ObjTemp.Packcode = Dr(GetColumnName(Col))
                            Exit Select
                        Case EnumColumns.Worker
                            If IsDBNull(Dr(GetColumnName(Col))) = False Then ObjTemp.Worker = Dr(GetColumnName(Col))
                            Exit Select
                        Case EnumColumns.Avgbprice
                            If IsDBNull(Dr(GetColumnName(Col))) = False Then ObjTemp.Avgbprice = Dr(GetColumnName(Col))
                            Exit Select
                        Case EnumColumns.Servernow
                            If IsDBNull(Dr(GetColumnName(Col))) = False Then ObjTemp.Servernow = Dr(GetColumnName(Col))
                            Exit Select
                        Case EnumColumns.Rentalcontract
                            If IsDBNull(Dr(GetColumnName(Col))) = False Then ObjTemp.Rentalcontract = Dr(GetColumnName(Col))
                            Exit Select
                        Case EnumColumns.LinkedTransType
                            If IsDBNull(Dr(GetColumnName(Col))) = False Then ObjTemp.LinkedTransType = Dr(GetColumnName(Col))
                            Exit Select
                        Case EnumColumns.LinkedTransID
                            If IsDBNull(Dr(GetColumnName(Col))) = False Then ObjTemp.LinkedTransID = Dr(GetColumnName(Col))
                            Exit Select
                        Case EnumColumns.C1
                            If IsDBNull(Dr(GetColumnName(Col))) = False Then ObjTemp.C1 = Dr(GetColumnName(Col))
                            Exit Select
                        Case EnumColumns.C2
                            If IsDBNull(Dr(GetColumnName(Col))) = False Then ObjTemp.C2 = Dr(GetColumnName(Col))
                            Exit Select
                    End Select
                Next
                Out_.Add(ObjTemp)
            Next
        Catch ex As Exception
            LogError(ex, " :: Itemmoves.GetListDataObj")
            ' Nothing, not an empty list, tells the caller that the query or the mapping failed.
            Out_ = Nothing
        End Try
        Return Out_
    End Function

    ''' <summary>
    ''' Packs the arguments into a new itemmoveInfo without touching the database or the cache.
    ''' Serial is Long here, matching the field, while the loading and saving methods take an
    ''' Integer serial.
    ''' </summary>
    Public Function GetObject(Serial As Long, Movedate As Integer, Store As Integer, Itemcode As Integer, Qtyin As Decimal, Qtyout As Decimal, Price As Decimal, Document As Integer, Posdoc As Integer, Movecode As Integer, Salestaxes As Decimal, Movetext As String, Addvalue As Decimal, Batchno As String, Discount As Decimal, Discountprecentage As Decimal, Remarks As String, Qty2in As Decimal, Qty2out As Decimal, Relateditem As Integer, Packsize As Decimal, Packcode As Integer, Worker As Integer, Avgbprice As Decimal, Servernow As Date, Rentalcontract As Integer, LinkedTransType As Integer, LinkedTransID As Integer, C1 As Integer, C2 As Integer) As itemmoveInfo
        Dim ItemObj As New itemmoveInfo
        With ItemObj
            .Serial = Serial
            .Movedate = Movedate
            .Store = Store
            .Itemcode = Itemcode
            .Qtyin = Qtyin
            .Qtyout = Qtyout
            .Price = Price
            .Document = Document
            .Posdoc = Posdoc
            .Movecode = Movecode
            .Salestaxes = Salestaxes
            .Movetext = Movetext
            .Addvalue = Addvalue
            .Batchno = Batchno
            .Discount = Discount
            .Discountprecentage = Discountprecentage
            .Remarks = Remarks
            .Qty2in = Qty2in
            .Qty2out = Qty2out
            .Relateditem = Relateditem
            .Packsize = Packsize
            .Packcode = Packcode
            .Worker = Worker
            .Avgbprice = Avgbprice
            .Servernow = Servernow
            .Rentalcontract = Rentalcontract
            .LinkedTransType = LinkedTransType
            .LinkedTransID = LinkedTransID
            .C1 = C1
            .C2 = C2
        End With
        Return ItemObj
    End Function

    ''' <summary>
    ''' The Default property: indexing an instance with a Serial, as in dao(42), reads or writes
    ''' Movedate. Movedate is an Integer column here, not a Date.
    ''' </summary>
    Default Public Property Movedate( _
                           Serial As Integer,
                           Optional UpdateDB As Boolean = True,
                           Optional UpdateInternalObj As Boolean = True,
                           Optional DBTrans As SqlTransaction = Nothing) As Integer
        Get
            ' When the cache holds this Serial, the getter returns the cached value. Otherwise the
            ' row is loaded, and LoadItem also fills the cache with it. All the column properties
            ' below follow this same rule.
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                Return DataObj.Movedate
            Else
                ' If LoadItem fails it returns Nothing, and CheckLoaded then throws an exception
                ' naming the Serial. If no row has that serial, LoadItem returns a default object,
                ' so the getter yields 0 and an empty object stays cached.
                Return CheckLoaded(LoadItem(Serial), Serial).Movedate
            End If
        End Get
        Set (value As Integer)
            If UpdateDB Then
                Dim SqlStr As New StringBuilder("Update Itemmoves set ")
                Dim Colname As String = GetColumnName(EnumColumns.Movedate)
                ' Serial is written into the SQL text as a number, while the new value goes in as
                ' a parameter. Example: Serial 42 gives Update Itemmoves set [Movedate]=@Movedate
                ' where Serial=42.
                SqlStr.Append("[").Append(Colname).Append("]=@").Append(Colname).Append(" where " & GetColumnName(EnumColumns.Serial) & "=").Append(Serial)
                Dim SqlConn As SqlConnection = Nothing
                Dim ExternalTrans As Boolean = False
                ' DBTrans is ByVal in these properties, so unlike the batch methods they never
                ' begin a transaction of their own; without one, each set is a single statement
                ' that stands alone.
                If IsNothing(DBTrans) Then
                    SqlConn = New SqlConnection(ConStr)
                Else
                    SqlConn = DBTrans.Connection
                    ExternalTrans = True
                End If
                Using Command As New SqlCommand(SqlStr.ToString, SqlConn)
                    SqlStr = Nothing
                    Command.Parameters.AddWithValue("@" & Colname, value)
                    Try
                        If ExternalTrans = True Then
                            Command.Transaction = DBTrans
                        Else
                            SqlConn.Open()
                        End If
                        ' The affected-row count is ignored, so a Serial with no row updates
                        ' nothing and still succeeds.
                        Command.ExecuteNonQuery()
                        If Not ExternalTrans Then SqlConn.Close()
                    Catch Ex As Exception
                        ' With a caller's transaction, the failure is rethrown before LogError runs,
                        ' with the original as the new exception's inner exception. Nothing is
                        ' logged here. The caller's transaction is left for the caller to roll back.
                        ' Without a transaction, the error is logged and rethrown.
                        If ExternalTrans Then
                            Throw New Exception(Ex.Message, Ex)
                        End If
                        LogError(Ex, " ::Itemmoves.Movedate")
                        Throw
                    Finally
                        If Not ExternalTrans Then SqlConn.Dispose()
                    End Try
                End Using
            End If

            ' The cache is updated only after a successful write, or when UpdateDB is False; a
            ' failed write throws above.
            If UpdateInternalObj Then
                ' Only a cache that holds this Serial is changed. Otherwise it is left as it is, and
                ' the next get loads the row.
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Movedate = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Store of one row, with the same cache-then-load getter and write-through setter as Movedate.
    ''' Example of the flags: Store(7, False) = 3 changes only a cached row 7, never the database,
    ''' so a later LoadItem(7) brings back the stored value.
    ''' </summary>
    Public Property [Store](
                           Serial As Integer,
                           Optional UpdateDB As Boolean = True,
                           Optional UpdateInternalObj As Boolean = True,
                           Optional DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                Return DataObj.Store
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Store
            End If
        End Get
        Set (value As Integer)
            If UpdateDB Then
                Dim SqlStr As New StringBuilder("Update Itemmoves set ")
                Dim Colname As String = GetColumnName(EnumColumns.Store)
                ' Example: Serial 7 gives Update Itemmoves set [Store]=@Store where Serial=7, with
                ' @Store holding the new value.
                SqlStr.Append("[").Append(Colname).Append("]=@").Append(Colname).Append(" where " & GetColumnName(EnumColumns.Serial) & "=").Append(Serial)
                Dim SqlConn As SqlConnection = Nothing
                Dim ExternalTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    SqlConn = New SqlConnection(ConStr)
                Else
                    SqlConn = DBTrans.Connection
                    ExternalTrans = True
                End If
                Using Command As New SqlCommand(SqlStr.ToString, SqlConn)
                    SqlStr = Nothing
                    Command.Parameters.AddWithValue("@" & Colname, value)
                    Try
                        If ExternalTrans = True Then
                            Command.Transaction = DBTrans
                        Else
                            SqlConn.Open()
                        End If
                        Command.ExecuteNonQuery()
                        If Not ExternalTrans Then SqlConn.Close()
                    Catch Ex As Exception
                        If ExternalTrans Then
                            Throw New Exception(Ex.Message, Ex)
                        End If
                        LogError(Ex, " ::Itemmoves.Store")
                        Throw
                    Finally
                        If Not ExternalTrans Then SqlConn.Dispose()
                    End Try
                End Using
            End If

            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Store = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Itemcode of one row. Setting it with UpdateInternalObj False writes the database but leaves
    ''' a cached copy of the row with the old value, and the getter keeps returning that value until
    ''' LoadItem runs for the row again.
    ''' </summary>
    Public Property [Itemcode](
                           Serial As Integer,
                           Optional UpdateDB As Boolean = True,
                           Optional UpdateInternalObj As Boolean = True,
                           Optional DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                Return DataObj.Itemcode
            Else
                ' A getter for a Serial other than the cached one loads that row and replaces the
                ' cache, so alternating reads between two serials query the database every time.
                Return CheckLoaded(LoadItem(Serial), Serial).Itemcode
            End If
        End Get
        Set (value As Integer)
            If UpdateDB Then
                Dim SqlStr As New StringBuilder("Update Itemmoves set ")
                Dim Colname As String = GetColumnName(EnumColumns.Itemcode)
                SqlStr.Append("[").Append(Colname).Append("]=@").Append(Colname).Append(" where " & GetColumnName(EnumColumns.Serial) & "=").Append(Serial)
                Dim SqlConn As SqlConnection = Nothing
                Dim ExternalTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    SqlConn = New SqlConnection(ConStr)
                Else
                    SqlConn = DBTrans.Connection
                    ExternalTrans = True
                End If
                Using Command As New SqlCommand(SqlStr.ToString, SqlConn)
                    SqlStr = Nothing
                    Command.Parameters.AddWithValue("@" & Colname, value)
                    Try
                        If ExternalTrans = True Then
                            Command.Transaction = DBTrans
                        Else
                            SqlConn.Open()
                        End If
                        Command.ExecuteNonQuery()
                        If Not ExternalTrans Then SqlConn.Close()
                    Catch Ex As Exception
                        If ExternalTrans Then
                            Throw New Exception(Ex.Message, Ex)
                        End If
                        LogError(Ex, " ::Itemmoves.Itemcode")
                        Throw
                    Finally
                        If Not ExternalTrans Then SqlConn.Dispose()
                    End Try
                End Using
            End If

            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Itemcode = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Decimal Qtyin of one row, read and written like Movedate. To change several columns of one
    ''' row together, pass the same DBTrans to each setter; without one, each set commits on its
    ''' own, and a failure midway leaves the earlier sets written.
    ''' </summary>
    Public Property [Qtyin](
                           Serial As Integer,
                           Optional UpdateDB As Boolean = True,
                           Optional UpdateInternalObj As Boolean = True,
                           Optional DBTrans As SqlTransaction = Nothing) As Decimal
        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                Return DataObj.Qtyin
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Qtyin
            End If
        End Get
        Set (value As Decimal)
            If UpdateDB Then
                Dim SqlStr As New StringBuilder("Update Itemmoves set ")
                Dim Colname As String = GetColumnName(EnumColumns.Qtyin)
                SqlStr.Append("[").Append(Colname).Append("]=@").Append(Colname).Append(" where " & GetColumnName(EnumColumns.Serial) & "=").Append(Serial)
                Dim SqlConn As SqlConnection = Nothing
                Dim ExternalTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    SqlConn = New SqlConnection(ConStr)
                Else
                    SqlConn = DBTrans.Connection
                    ExternalTrans = True
                End If
                Using Command As New SqlCommand(SqlStr.ToString, SqlConn)
                    SqlStr = Nothing
                    ' AddWithValue infers the SQL type from the Decimal value, so the parameter's
                    ' precision and scale follow the value passed.
                    Command.Parameters.AddWithValue("@" & Colname, value)
                    Try
                        If ExternalTrans = True Then
                            Command.Transaction = DBTrans
                        Else
                            SqlConn.Open()
                        End If
                        Command.ExecuteNonQuery()
                        If Not ExternalTrans Then SqlConn.Close()
                    Catch Ex As Exception
                        If ExternalTrans Then
                            Throw New Exception(Ex.Message, Ex)
                        End If
                        LogError(Ex, " ::Itemmoves.Qtyin")
                        Throw
                    Finally
                        If Not ExternalTrans Then SqlConn.Dispose()
                    End Try
                End Using
            End If

            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Qtyin = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Decimal Qtyout of one row. Each setter writes only its own column, so Qtyin and Qtyout are
    ''' never changed together in one statement here.
    ''' </summary>
    Public Property [Qtyout](
                           Serial As Integer,
                           Optional UpdateDB As Boolean = True,
                           Optional UpdateInternalObj As Boolean = True,
                           Optional DBTrans As SqlTransaction = Nothing) As Decimal
        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                Return DataObj.Qtyout
            Else
                ' LoadItem reads the whole row, so after this call the other getters for the same
                ' Serial are served from the cache without another query.
                Return CheckLoaded(LoadItem(Serial), Serial).Qtyout
            End If
        End Get
        Set (value As Decimal)
            If UpdateDB Then
                Dim SqlStr As New StringBuilder("Update Itemmoves set ")
                Dim Colname As String = GetColumnName(EnumColumns.Qtyout)
                SqlStr.Append("[").Append(Colname).Append("]=@").Append(Colname).Append(" where " & GetColumnName(EnumColumns.Serial) & "=").Append(Serial)
                Dim SqlConn As SqlConnection = Nothing
                Dim ExternalTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    SqlConn = New SqlConnection(ConStr)
                Else
                    SqlConn = DBTrans.Connection
                    ExternalTrans = True
                End If
                Using Command As New SqlCommand(SqlStr.ToString, SqlConn)
                    SqlStr = Nothing
                    Command.Parameters.AddWithValue("@" & Colname, value)
                    Try
                        If ExternalTrans = True Then
                            Command.Transaction = DBTrans
                        Else
                            SqlConn.Open()
                        End If
                        Command.ExecuteNonQuery()
                        If Not ExternalTrans Then SqlConn.Close()
                    Catch Ex As Exception
                        If ExternalTrans Then
                            Throw New Exception(Ex.Message, Ex)
                        End If
                        LogError(Ex, " ::Itemmoves.Qtyout")
                        Throw
                    Finally
                        If Not ExternalTrans Then SqlConn.Dispose()
                    End Try
                End Using
            End If

            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Qtyout = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Decimal Price of one row. SaveData writes Price together with every other column; this
    ''' setter changes Price alone and leaves the rest of the row as stored.
    ''' </summary>
    Public Property [Price](
                           Serial As Integer,
                           Optional UpdateDB As Boolean = True,
                           Optional UpdateInternalObj As Boolean = True,
                           Optional DBTrans As SqlTransaction = Nothing) As Decimal
        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                Return DataObj.Price
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Price
            End If
        End Get
        Set (value As Decimal)
            If UpdateDB Then
                Dim SqlStr As New StringBuilder("Update Itemmoves set ")
                Dim Colname As String = GetColumnName(EnumColumns.Price)
                SqlStr.Append("[").Append(Colname).Append("]=@").Append(Colname).Append(" where " & GetColumnName(EnumColumns.Serial) & "=").Append(Serial)
                Dim SqlConn As SqlConnection = Nothing
                Dim ExternalTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    SqlConn = New SqlConnection(ConStr)
                Else
                    SqlConn = DBTrans.Connection
                    ExternalTrans = True
                End If
                Using Command As New SqlCommand(SqlStr.ToString, SqlConn)
                    SqlStr = Nothing
                    Command.Parameters.AddWithValue("@" & Colname, value)
                    Try
                        If ExternalTrans = True Then
                            Command.Transaction = DBTrans
                        Else
                            SqlConn.Open()
                        End If
                        Command.ExecuteNonQuery()
                        If Not ExternalTrans Then SqlConn.Close()
                    Catch Ex As Exception
                        If ExternalTrans Then
                            Throw New Exception(Ex.Message, Ex)
                        End If
                        LogError(Ex, " ::Itemmoves.Price")
                        Throw
                    Finally
                        If Not ExternalTrans Then SqlConn.Dispose()
                    End Try
                End Using
            End If

            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Price = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Integer Document of one row; IfExists_BatchNo_NoExHandling compares against this column when
    ''' it excludes one document.
    ''' </summary>
    Public Property [Document](
                           Serial As Integer,
                           Optional UpdateDB As Boolean = True,
                           Optional UpdateInternalObj As Boolean = True,
                           Optional DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                Return DataObj.Document
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Document
            End If
        End Get
        Set (value As Integer)
            If UpdateDB Then
                Dim SqlStr As New StringBuilder("Update Itemmoves set ")
                Dim Colname As String = GetColumnName(EnumColumns.Document)
                SqlStr.Append("[").Append(Colname).Append("]=@").Append(Colname).Append(" where " & GetColumnName(EnumColumns.Serial) & "=").Append(Serial)
                Dim SqlConn As SqlConnection = Nothing
                Dim ExternalTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    SqlConn = New SqlConnection(ConStr)
                Else
                    SqlConn = DBTrans.Connection
                    ExternalTrans = True
                End If
                Using Command As New SqlCommand(SqlStr.ToString, SqlConn)
                    SqlStr = Nothing
                    Command.Parameters.AddWithValue("@" & Colname, value)
                    Try
                        If ExternalTrans = True Then
                            Command.Transaction = DBTrans
                        Else
                            SqlConn.Open()
                        End If
                        Command.ExecuteNonQuery()
                        If Not ExternalTrans Then SqlConn.Close()
                    Catch Ex As Exception
                        If ExternalTrans Then
                            Throw New Exception(Ex.Message, Ex)
                        End If
                        LogError(Ex, " ::Itemmoves.Document")
                        Throw
                    Finally
                        If Not ExternalTrans Then SqlConn.Dispose()
                    End Try
                End Using
            End If

            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Document = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Integer Posdoc of one row. A failed write without a transaction is logged under
    ''' Itemmoves.Posdoc and rethrown by a bare Throw, which keeps the original stack trace.
    ''' </summary>
    Public Property [Posdoc](
                           Serial As Integer,
                           Optional UpdateDB As Boolean = True,
                           Optional UpdateInternalObj As Boolean = True,
                           Optional DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                Return DataObj.Posdoc
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Posdoc
            End If
        End Get
        Set (value As Integer)
            If UpdateDB Then
                Dim SqlStr As New StringBuilder("Update Itemmoves set ")
                Dim Colname As String = GetColumnName(EnumColumns.Posdoc)
                SqlStr.Append("[").Append(Colname).Append("]=@").Append(Colname).Append(" where " & GetColumnName(EnumColumns.Serial) & "=").Append(Serial)
                Dim SqlConn As SqlConnection = Nothing
                Dim ExternalTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    SqlConn = New SqlConnection(ConStr)
                Else
                    SqlConn = DBTrans.Connection
                    ExternalTrans = True
                End If
                Using Command As New SqlCommand(SqlStr.ToString, SqlConn)
                    SqlStr = Nothing
                    Command.Parameters.AddWithValue("@" & Colname, value)
                    Try
                        If ExternalTrans = True Then
                            Command.Transaction = DBTrans
                        Else
                            SqlConn.Open()
                        End If
                        Command.ExecuteNonQuery()
                        If Not ExternalTrans Then SqlConn.Close()
                    Catch Ex As Exception
                        If ExternalTrans Then
                            Throw New Exception(Ex.Message, Ex)
                        End If
                        LogError(Ex, " ::Itemmoves.Posdoc")
                        Throw
                    Finally
                        If Not ExternalTrans Then SqlConn.Dispose()
                    End Try
                End Using
            End If

            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Posdoc = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Integer Movecode of one row. An update without a caller's transaction opens a fresh
    ''' connection for this one statement and disposes it in Finally.
    ''' </summary>
    Public Property [Movecode](
                           Serial As Integer,
                           Optional UpdateDB As Boolean = True,
                           Optional UpdateInternalObj As Boolean = True,
                           Optional DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                Return DataObj.Movecode
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Movecode
            End If
        End Get
        Set (value As Integer)
            If UpdateDB Then
                Dim SqlStr As New StringBuilder("Update Itemmoves set ")
                Dim Colname As String = GetColumnName(EnumColumns.Movecode)
                SqlStr.Append("[").Append(Colname).Append("]=@").Append(Colname).Append(" where " & GetColumnName(EnumColumns.Serial) & "=").Append(Serial)
                Dim SqlConn As SqlConnection = Nothing
                Dim ExternalTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    SqlConn = New SqlConnection(ConStr)
                Else
                    SqlConn = DBTrans.Connection
                    ExternalTrans = True
                End If
                Using Command As New SqlCommand(SqlStr.ToString, SqlConn)
                    SqlStr = Nothing
                    Command.Parameters.AddWithValue("@" & Colname, value)
                    Try
                        If ExternalTrans = True Then
                            Command.Transaction = DBTrans
                        Else
                            SqlConn.Open()
                        End If
                        Command.ExecuteNonQuery()
                        If Not ExternalTrans Then SqlConn.Close()
                    Catch Ex As Exception
                        If ExternalTrans Then
                            Throw New Exception(Ex.Message, Ex)
                        End If
                        LogError(Ex, " ::Itemmoves.Movecode")
                        Throw
                    Finally
                        If Not ExternalTrans Then SqlConn.Dispose()
                    End Try
                End Using
            End If

            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Movecode = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Decimal Salestaxes of one row. After a successful write through this property, a getter for
    ''' the same cached Serial returns the new value without a query.
    ''' </summary>
    Public Property [Salestaxes](
                           Serial As Integer,
                           Optional UpdateDB As Boolean = True,
                           Optional UpdateInternalObj As Boolean = True,
                           Optional DBTrans As SqlTransaction = Nothing) As Decimal
        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                Return DataObj.Salestaxes
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Salestaxes
            End If
        End Get
        Set (value As Decimal)
            If UpdateDB Then
                Dim SqlStr As New StringBuilder("Update Itemmoves set ")
                Dim Colname As String = GetColumnName(EnumColumns.Salestaxes)
                SqlStr.Append("[").Append(Colname).Append("]=@").Append(Colname).Append(" where " & GetColumnName(EnumColumns.Serial) & "=").Append(Serial)
                Dim SqlConn As SqlConnection = Nothing
                Dim ExternalTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    SqlConn = New SqlConnection(ConStr)
                Else
                    SqlConn = DBTrans.Connection
                    ExternalTrans = True
                End If
                Using Command As New SqlCommand(SqlStr.ToString, SqlConn)
                    SqlStr = Nothing
                    Command.Parameters.AddWithValue("@" & Colname, value)
                    Try
                        If ExternalTrans = True Then
                            Command.Transaction = DBTrans
                        Else
                            SqlConn.Open()
                        End If
                        Command.ExecuteNonQuery()
                        If Not ExternalTrans Then SqlConn.Close()
                    Catch Ex As Exception
                        If ExternalTrans Then
                            Throw New Exception(Ex.Message, Ex)
                        End If
                        LogError(Ex, " ::Itemmoves.Salestaxes")
                        Throw
                    Finally
                        If Not ExternalTrans Then SqlConn.Dispose()
                    End Try
                End Using
            End If

            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Salestaxes = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' String Movetext of one row. A Nothing value leaves the parameter with no value at all, which
    ''' SQL Server rejects as a missing parameter, so the setter then throws; an empty string stores
    ''' empty text.
    ''' </summary>
    Public Property [Movetext](
                           Serial As Integer,
                           Optional UpdateDB As Boolean = True,
                           Optional UpdateInternalObj As Boolean = True,
                           Optional DBTrans As SqlTransaction = Nothing) As String
        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                ' The cached string is returned as it is; LoadItem leaves it as an empty string,
                ' not Nothing, when the column is null.
                Return DataObj.Movetext
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Movetext
            End If
        End Get
        Set (value As String)
            If UpdateDB Then
                Dim SqlStr As New StringBuilder("Update Itemmoves set ")
                Dim Colname As String = GetColumnName(EnumColumns.Movetext)
                SqlStr.Append("[").Append(Colname).Append("]=@").Append(Colname).Append(" where " & GetColumnName(EnumColumns.Serial) & "=").Append(Serial)
                Dim SqlConn As SqlConnection = Nothing
                Dim ExternalTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    SqlConn = New SqlConnection(ConStr)
                Else
                    SqlConn = DBTrans.Connection
                    ExternalTrans = True
                End If
                Using Command As New SqlCommand(SqlStr.ToString, SqlConn)
                    SqlStr = Nothing
                    Command.Parameters.AddWithValue("@" & Colname, value)
                    Try
                        If ExternalTrans = True Then
                            Command.Transaction = DBTrans
                        Else
                            SqlConn.Open()
                        End If
                        Command.ExecuteNonQuery()
                        If Not ExternalTrans Then SqlConn.Close()
                    Catch Ex As Exception
                        If ExternalTrans Then
                            Throw New Exception(Ex.Message, Ex)
                        End If
                        LogError(Ex, " ::Itemmoves.Movetext")
                        Throw
                    Finally
                        If Not ExternalTrans Then SqlConn.Dispose()
                    End Try
                End Using
            End If

            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Movetext = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Decimal Addvalue of one row. With UpdateDB False the change lives only in the cache, and it
    ''' reaches the database only through SaveData, UpdateDataTable or a later set with UpdateDB
    ''' True.
    ''' </summary>
    Public Property [Addvalue](
                           Serial As Integer,
                           Optional UpdateDB As Boolean = True,
                           Optional UpdateInternalObj As Boolean = True,
                           Optional DBTrans As SqlTransaction = Nothing) As Decimal
        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                Return DataObj.Addvalue
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Addvalue
            End If
        End Get
        Set (value As Decimal)
            If UpdateDB Then
                Dim SqlStr As New StringBuilder("Update Itemmoves set ")
                Dim Colname As String = GetColumnName(EnumColumns.Addvalue)
                SqlStr.Append("[").Append(Colname).Append("]=@").Append(Colname).Append(" where " & GetColumnName(EnumColumns.Serial) & "=").Append(Serial)
                Dim SqlConn As SqlConnection = Nothing
                Dim ExternalTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    SqlConn = New SqlConnection(ConStr)
                Else
                    SqlConn = DBTrans.Connection
                    ExternalTrans = True
                End If
                Using Command As New SqlCommand(SqlStr.ToString, SqlConn)
                    SqlStr = Nothing
                    Command.Parameters.AddWithValue("@" & Colname, value)
                    Try
                        If ExternalTrans = True Then
                            Command.Transaction = DBTrans
                        Else
                            SqlConn.Open()
                        End If
                        Command.ExecuteNonQuery()
                        If Not ExternalTrans Then SqlConn.Close()
                    Catch Ex As Exception
                        If ExternalTrans Then
                            Throw New Exception(Ex.Message, Ex)
                        End If
                        LogError(Ex, " ::Itemmoves.Addvalue")
                        Throw
                    Finally
                        If Not ExternalTrans Then SqlConn.Dispose()
                    End Try
                End Using
            End If

            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Addvalue = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' String Batchno of one row. IfExists_BatchNo_NoExHandling matches this column against the
    ''' whole batch number, so a value written here is found there only by an equal string.
    ''' </summary>
    Public Property [Batchno](
                           Serial As Integer,
                           Optional UpdateDB As Boolean = True,
                           Optional UpdateInternalObj As Boolean = True,
                           Optional DBTrans As SqlTransaction = Nothing) As String
        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                Return DataObj.Batchno
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Batchno
            End If
        End Get
        Set (value As String)
            If UpdateDB Then
                Dim SqlStr As New StringBuilder("Update Itemmoves set ")
                Dim Colname As String = GetColumnName(EnumColumns.Batchno)
                SqlStr.Append("[").Append(Colname).Append("]=@").Append(Colname).Append(" where " & GetColumnName(EnumColumns.Serial) & "=").Append(Serial)
                Dim SqlConn As SqlConnection = Nothing
                Dim ExternalTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    SqlConn = New SqlConnection(ConStr)
                Else
                    SqlConn = DBTrans.Connection
                    ExternalTrans = True
                End If
                Using Command As New SqlCommand(SqlStr.ToString, SqlConn)
                    SqlStr = Nothing
                    Command.Parameters.AddWithValue("@" & Colname, value)
                    Try
                        If ExternalTrans = True Then
                            Command.Transaction = DBTrans
                        Else
                            SqlConn.Open()
                        End If
                        Command.ExecuteNonQuery()
                        If Not ExternalTrans Then SqlConn.Close()
                    Catch Ex As Exception
                        If ExternalTrans Then
                            Throw New Exception(Ex.Message, Ex)
                        End If
                        LogError(Ex, " ::Itemmoves.Batchno")
                        Throw
                    Finally
                        If Not ExternalTrans Then SqlConn.Dispose()
                    End Try
                End Using
            End If

            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Batchno = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Decimal Discount of one row. It is written on its own; setting it never recomputes
    ''' Discountprecentage, and the reverse holds too.
    ''' </summary>
    Public Property [Discount](
                           Serial As Integer,
                           Optional UpdateDB As Boolean = True,
                           Optional UpdateInternalObj As Boolean = True,
                           Optional DBTrans As SqlTransaction = Nothing) As Decimal
        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                Return DataObj.Discount
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Discount
            End If
        End Get
        Set (value As Decimal)
            If UpdateDB Then
                Dim SqlStr As New StringBuilder("Update Itemmoves set ")
                Dim Colname As String = GetColumnName(EnumColumns.Discount)
                SqlStr.Append("[").Append(Colname).Append("]=@").Append(Colname).Append(" where " & GetColumnName(EnumColumns.Serial) & "=").Append(Serial)
                Dim SqlConn As SqlConnection = Nothing
                Dim ExternalTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    SqlConn = New SqlConnection(ConStr)
                Else
                    SqlConn = DBTrans.Connection
                    ExternalTrans = True
                End If
                Using Command As New SqlCommand(SqlStr.ToString, SqlConn)
                    SqlStr = Nothing
                    Command.Parameters.AddWithValue("@" & Colname, value)
                    Try
                        If ExternalTrans = True Then
                            Command.Transaction = DBTrans
                        Else
                            SqlConn.Open()
                        End If
                        Command.ExecuteNonQuery()
                        If Not ExternalTrans Then SqlConn.Close()
                    Catch Ex As Exception
                        If ExternalTrans Then
                            Throw New Exception(Ex.Message, Ex)
                        End If
                        LogError(Ex, " ::Itemmoves.Discount")
                        Throw
                    Finally
                        If Not ExternalTrans Then SqlConn.Dispose()
                    End Try
                End Using
            End If

            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Discount = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Decimal Discountprecentage of one row, stored exactly as given; this class never derives it
    ''' from Discount or Price.
    ''' </summary>
    Public Property [Discountprecentage](
                           Serial As Integer,
                           Optional UpdateDB As Boolean = True,
                           Optional UpdateInternalObj As Boolean = True,
                           Optional DBTrans As SqlTransaction = Nothing) As Decimal
        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                Return DataObj.Discountprecentage
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Discountprecentage
            End If
        End Get
        Set (value As Decimal)
            If UpdateDB Then
                Dim SqlStr As New StringBuilder("Update Itemmoves set ")
                Dim Colname As String = GetColumnName(EnumColumns.Discountprecentage)
                SqlStr.Append("[").Append(Colname).Append("]=@").Append(Colname).Append(" where " & GetColumnName(EnumColumns.Serial) & "=").Append(Serial)
                Dim SqlConn As SqlConnection = Nothing
                Dim ExternalTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    SqlConn = New SqlConnection(ConStr)
                Else
                    SqlConn = DBTrans.Connection
                    ExternalTrans = True
                End If
                Using Command As New SqlCommand(SqlStr.ToString, SqlConn)
                    SqlStr = Nothing
                    Command.Parameters.AddWithValue("@" & Colname, value)
                    Try
                        If ExternalTrans = True Then
                            Command.Transaction = DBTrans
                        Else
                            SqlConn.Open()
                        End If
                        Command.ExecuteNonQuery()
                        If Not ExternalTrans Then SqlConn.Close()
                    Catch Ex As Exception
                        If ExternalTrans Then
                            Throw New Exception(Ex.Message, Ex)
                        End If
                        LogError(Ex, " ::Itemmoves.Discountprecentage")
                        Throw
                    Finally
                        If Not ExternalTrans Then SqlConn.Dispose()
                    End Try
                End Using
            End If

            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Discountprecentage = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' String Remarks of one row. As with Movetext, pass an empty string rather than Nothing, since
    ''' a Nothing value leaves the parameter without a value and the update fails.
    ''' </summary>
    Public Property [Remarks](
                           Serial As Integer,
                           Optional UpdateDB As Boolean = True,
                           Optional UpdateInternalObj As Boolean = True,
                           Optional DBTrans As SqlTransaction = Nothing) As String
        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                Return DataObj.Remarks
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Remarks
            End If
        End Get
        Set (value As String)
            If UpdateDB Then
                Dim SqlStr As New StringBuilder("Update Itemmoves set ")
                Dim Colname As String = GetColumnName(EnumColumns.Remarks)
                SqlStr.Append("[").Append(Colname).Append("]=@").Append(Colname).Append(" where " & GetColumnName(EnumColumns.Serial) & "=").Append(Serial)
                Dim SqlConn As SqlConnection = Nothing
                Dim ExternalTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    SqlConn = New SqlConnection(ConStr)
                Else
                    SqlConn = DBTrans.Connection
                    ExternalTrans = True
                End If
                Using Command As New SqlCommand(SqlStr.ToString, SqlConn)
                    SqlStr = Nothing
                    Command.Parameters.AddWithValue("@" & Colname, value)
                    Try
                        If ExternalTrans = True Then
                            Command.Transaction = DBTrans
                        Else
                            SqlConn.Open()
                        End If
                        Command.ExecuteNonQuery()
                        If Not ExternalTrans Then SqlConn.Close()
                    Catch Ex As Exception
                        If ExternalTrans Then
                            Throw New Exception(Ex.Message, Ex)
                        End If
                        LogError(Ex, " ::Itemmoves.Remarks")
                        Throw
                    Finally
                        If Not ExternalTrans Then SqlConn.Dispose()
                    End Try
                End Using
            End If

            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Remarks = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Decimal Qty2in of one row. Qty2in and Qty2out are independent of Qtyin and Qtyout here; no
    ''' method in this class derives one from another.
    ''' </summary>
    Public Property [Qty2in](
                           Serial As Integer,
                           Optional UpdateDB As Boolean = True,
                           Optional UpdateInternalObj As Boolean = True,
                           Optional DBTrans As SqlTransaction = Nothing) As Decimal
        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                Return DataObj.Qty2in
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Qty2in
            End If
        End Get
        Set (value As Decimal)
            If UpdateDB Then
                Dim SqlStr As New StringBuilder("Update Itemmoves set ")
                Dim Colname As String = GetColumnName(EnumColumns.Qty2in)
                SqlStr.Append("[").Append(Colname).Append("]=@").Append(Colname).Append(" where " & GetColumnName(EnumColumns.Serial) & "=").Append(Serial)
                Dim SqlConn As SqlConnection = Nothing
                Dim ExternalTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    SqlConn = New SqlConnection(ConStr)
                Else
                    SqlConn = DBTrans.Connection
                    ExternalTrans = True
                End If
                Using Command As New SqlCommand(SqlStr.ToString, SqlConn)
                    SqlStr = Nothing
                    Command.Parameters.AddWithValue("@" & Colname, value)
                    Try
                        If ExternalTrans = True Then
                            Command.Transaction = DBTrans
                        Else
                            SqlConn.Open()
                        End If
                        Command.ExecuteNonQuery()
                        If Not ExternalTrans Then SqlConn.Close()
                    Catch Ex As Exception
                        If ExternalTrans Then
                            Throw New Exception(Ex.Message, Ex)
                        End If
                        LogError(Ex, " ::Itemmoves.Qty2in")
                        Throw
                    Finally
                        If Not ExternalTrans Then SqlConn.Dispose()
                    End Try
                End Using
            End If

            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Qty2in = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Decimal Qty2out of one row, cached and written through like the other quantity columns.
    ''' </summary>
    Public Property [Qty2out](
                           Serial As Integer,
                           Optional UpdateDB As Boolean = True,
                           Optional UpdateInternalObj As Boolean = True,
                           Optional DBTrans As SqlTransaction = Nothing) As Decimal
        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                Return DataObj.Qty2out
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Qty2out
            End If
        End Get
        Set (value As Decimal)
            If UpdateDB Then
                Dim SqlStr As New StringBuilder("Update Itemmoves set ")
                Dim Colname As String = GetColumnName(EnumColumns.Qty2out)
                SqlStr.Append("[").Append(Colname).Append("]=@").Append(Colname).Append(" where " & GetColumnName(EnumColumns.Serial) & "=").Append(Serial)
                Dim SqlConn As SqlConnection = Nothing
                Dim ExternalTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    SqlConn = New SqlConnection(ConStr)
                Else
                    SqlConn = DBTrans.Connection
                    ExternalTrans = True
                End If
                Using Command As New SqlCommand(SqlStr.ToString, SqlConn)
                    SqlStr = Nothing
                    Command.Parameters.AddWithValue("@" & Colname, value)
                    Try
                        If ExternalTrans = True Then
                            Command.Transaction = DBTrans
                        Else
                            SqlConn.Open()
                        End If
                        Command.ExecuteNonQuery()
                        If Not ExternalTrans Then SqlConn.Close()
                    Catch Ex As Exception
                        If ExternalTrans Then
                            Throw New Exception(Ex.Message, Ex)
                        End If
                        LogError(Ex, " ::Itemmoves.Qty2out")
                        Throw
                    Finally
                        If Not ExternalTrans Then SqlConn.Dispose()
                    End Try
                End Using
            End If

            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Qty2out = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Integer Relateditem of one row. Setting it changes only this row, since each setter's UPDATE
    ''' is limited to the one Serial.
    ''' </summary>
    Public Property [Relateditem](
                           Serial As Integer,
                           Optional UpdateDB As Boolean = True,
                           Optional UpdateInternalObj As Boolean = True,
                           Optional DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                Return DataObj.Relateditem
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Relateditem
            End If
        End Get
        Set (value As Integer)
            If UpdateDB Then
                Dim SqlStr As New StringBuilder("Update Itemmoves set ")
                Dim Colname As String = GetColumnName(EnumColumns.Relateditem)
                SqlStr.Append("[").Append(Colname).Append("]=@").Append(Colname).Append(" where " & GetColumnName(EnumColumns.Serial) & "=").Append(Serial)
                Dim SqlConn As SqlConnection = Nothing
                Dim ExternalTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    SqlConn = New SqlConnection(ConStr)
                Else
                    SqlConn = DBTrans.Connection
                    ExternalTrans = True
                End If
                Using Command As New SqlCommand(SqlStr.ToString, SqlConn)
                    SqlStr = Nothing
                    Command.Parameters.AddWithValue("@" & Colname, value)
                    Try
                        If ExternalTrans = True Then
                            Command.Transaction = DBTrans
                        Else
                            SqlConn.Open()
                        End If
                        Command.ExecuteNonQuery()
                        If Not ExternalTrans Then SqlConn.Close()
                    Catch Ex As Exception
                        If ExternalTrans Then
                            Throw New Exception(Ex.Message, Ex)
                        End If
                        LogError(Ex, " ::Itemmoves.Relateditem")
                        Throw
                    Finally
                        If Not ExternalTrans Then SqlConn.Dispose()
                    End Try
                End Using
            End If

            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Relateditem = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Decimal Packsize of one row. Packsize and Packcode are stored by separate setters, and
    ''' nothing checks one against the other.
    ''' </summary>
    Public Property [Packsize](
                           Serial As Integer,
                           Optional UpdateDB As Boolean = True,
                           Optional UpdateInternalObj As Boolean = True,
                           Optional DBTrans As SqlTransaction = Nothing) As Decimal
        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                Return DataObj.Packsize
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Packsize
            End If
        End Get
        Set (value As Decimal)
            If UpdateDB Then
                Dim SqlStr As New StringBuilder("Update Itemmoves set ")
                Dim Colname As String = GetColumnName(EnumColumns.Packsize)
                SqlStr.Append("[").Append(Colname).Append("]=@").Append(Colname).Append(" where " & GetColumnName(EnumColumns.Serial) & "=").Append(Serial)
                Dim SqlConn As SqlConnection = Nothing
                Dim ExternalTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    SqlConn = New SqlConnection(ConStr)
                Else
                    SqlConn = DBTrans.Connection
                    ExternalTrans = True
                End If
                Using Command As New SqlCommand(SqlStr.ToString, SqlConn)
                    SqlStr = Nothing
                    Command.Parameters.AddWithValue("@" & Colname, value)
                    Try
                        If ExternalTrans = True Then
                            Command.Transaction = DBTrans
                        Else
                            SqlConn.Open()
                        End If
                        Command.ExecuteNonQuery()
                        If Not ExternalTrans Then SqlConn.Close()
                    Catch Ex As Exception
                        If ExternalTrans Then
                            Throw New Exception(Ex.Message, Ex)
                        End If
                        LogError(Ex, " ::Itemmoves.Packsize")
                        Throw
                    Finally
                        If Not ExternalTrans Then SqlConn.Dispose()
                    End Try
                End Using
            End If

            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Packsize = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Integer Packcode of one row, cached and written through like Movedate.
    ''' </summary>
    Public Property [Packcode](
                           Serial As Integer,
                           Optional UpdateDB As Boolean = True,
                           Optional UpdateInternalObj As Boolean = True,
                           Optional DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                Return DataObj.Packcode
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Packcode
            End If
        End Get
        Set (value As Integer)
            If UpdateDB Then
                Dim SqlStr As New StringBuilder("Update Itemmoves set ")
                Dim Colname As String = GetColumnName(EnumColumns.Packcode)
                SqlStr.Append("[").Append(Colname).Append("]=@").Append(Colname).Append(" where " & GetColumnName(EnumColumns.Serial) & "=").Append(Serial)
                Dim SqlConn As SqlConnection = Nothing
                Dim ExternalTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    SqlConn = New SqlConnection(ConStr)
                Else
                    SqlConn = DBTrans.Connection
                    ExternalTrans = True
                End If
                Using Command As New SqlCommand(SqlStr.ToString, SqlConn)
                    SqlStr = Nothing
                    Command.Parameters.AddWithValue("@" & Colname, value)
                    Try
                        If ExternalTrans = True Then
                            Command.Transaction = DBTrans
                        Else
                            SqlConn.Open()
                        End If
                        Command.ExecuteNonQuery()
                        If Not ExternalTrans Then SqlConn.Close()
                    Catch Ex As Exception
                        If ExternalTrans Then
                            Throw New Exception(Ex.Message, Ex)
                        End If
                        LogError(Ex, " ::Itemmoves.Packcode")
                        Throw
                    Finally
                        If Not ExternalTrans Then SqlConn.Dispose()
                    End Try
                End Using
            End If

            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Packcode = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Integer Worker of one row, written as given; the setter applies no range or existence check
    ''' to the value.
    ''' </summary>
    Public Property [Worker](
                           Serial As Integer,
                           Optional UpdateDB As Boolean = True,
                           Optional UpdateInternalObj As Boolean = True,
                           Optional DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                Return DataObj.Worker
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Worker
            End If
        End Get
        Set (value As Integer)
            If UpdateDB Then
                Dim SqlStr As New StringBuilder("Update Itemmoves set ")
                Dim Colname As String = GetColumnName(EnumColumns.Worker)
                SqlStr.Append("[").Append(Colname).Append("]=@").Append(Colname).Append(" where " & GetColumnName(EnumColumns.Serial) & "=").Append(Serial)
                Dim SqlConn As SqlConnection = Nothing
                Dim ExternalTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    SqlConn = New SqlConnection(ConStr)
                Else
                    SqlConn = DBTrans.Connection
                    ExternalTrans = True
                End If
                Using Command As New SqlCommand(SqlStr.ToString, SqlConn)
                    SqlStr = Nothing
                    Command.Parameters.AddWithValue("@" & Colname, value)
                    Try
                        If ExternalTrans = True Then
                            Command.Transaction = DBTrans
                        Else
                            SqlConn.Open()
                        End If
                        Command.ExecuteNonQuery()
                        If Not ExternalTrans Then SqlConn.Close()
                    Catch Ex As Exception
                        If ExternalTrans Then
                            Throw New Exception(Ex.Message, Ex)
                        End If
                        LogError(Ex, " ::Itemmoves.Worker")
                        Throw
                    Finally
                        If Not ExternalTrans Then SqlConn.Dispose()
                    End Try
                End Using
            End If

            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Worker = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Decimal Avgbprice of one row. It is written only when a caller sets it here or through
    ''' SaveData or UpdateDataTable; this class never computes it.
    ''' </summary>
    Public Property [Avgbprice](
                           Serial As Integer,
                           Optional UpdateDB As Boolean = True,
                           Optional UpdateInternalObj As Boolean = True,
                           Optional DBTrans As SqlTransaction = Nothing) As Decimal
        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                Return DataObj.Avgbprice
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Avgbprice
            End If
        End Get
        Set (value As Decimal)
            If UpdateDB Then
                Dim SqlStr As New StringBuilder("Update Itemmoves set ")
                Dim Colname As String = GetColumnName(EnumColumns.Avgbprice)
                SqlStr.Append("[").Append(Colname).Append("]=@").Append(Colname).Append(" where " & GetColumnName(EnumColumns.Serial) & "=").Append(Serial)
                Dim SqlConn As SqlConnection = Nothing
                Dim ExternalTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    SqlConn = New SqlConnection(ConStr)
                Else
                    SqlConn = DBTrans.Connection
                    ExternalTrans = True
                End If
                Using Command As New SqlCommand(SqlStr.ToString, SqlConn)
                    SqlStr = Nothing
                    Command.Parameters.AddWithValue("@" & Colname, value)
                    Try
                        If ExternalTrans = True Then
                            Command.Transaction = DBTrans
                        Else
                            SqlConn.Open()
                        End If
                        Command.ExecuteNonQuery()
                        If Not ExternalTrans Then SqlConn.Close()
                    Catch Ex As Exception
                        If ExternalTrans Then
                            Throw New Exception(Ex.Message, Ex)
                        End If
                        LogError(Ex, " ::Itemmoves.Avgbprice")
                        Throw
                    Finally
                        If Not ExternalTrans Then SqlConn.Dispose()
                    End Try
                End Using
            End If

            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Avgbprice = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Date Servernow of one row. The value is sent as a DateTime parameter, and a null column
    ''' reads back as the default Date from LoadItem rather than failing.
    ''' </summary>
    Public Property [Servernow](
                           Serial As Integer,
                           Optional UpdateDB As Boolean = True,
                           Optional UpdateInternalObj As Boolean = True,
                           Optional DBTrans As SqlTransaction = Nothing) As Date
        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                Return DataObj.Servernow
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Servernow
            End If
        End Get
        Set (value As Date)
            If UpdateDB Then
                Dim SqlStr As New StringBuilder("Update Itemmoves set ")
                Dim Colname As String = GetColumnName(EnumColumns.Servernow)
                SqlStr.Append("[").Append(Colname).Append("]=@").Append(Colname).Append(" where " & GetColumnName(EnumColumns.Serial) & "=").Append(Serial)
                Dim SqlConn As SqlConnection = Nothing
                Dim ExternalTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    SqlConn = New SqlConnection(ConStr)
                Else
                    SqlConn = DBTrans.Connection
                    ExternalTrans = True
                End If
                Using Command As New SqlCommand(SqlStr.ToString, SqlConn)
                    SqlStr = Nothing
                    Command.Parameters.AddWithValue("@" & Colname, value)
                    Try
                        If ExternalTrans = True Then
                            Command.Transaction = DBTrans
                        Else
                            SqlConn.Open()
                        End If
                        Command.ExecuteNonQuery()
                        If Not ExternalTrans Then SqlConn.Close()
                    Catch Ex As Exception
                        If ExternalTrans Then
                            Throw New Exception(Ex.Message, Ex)
                        End If
                        LogError(Ex, " ::Itemmoves.Servernow")
                        Throw
                    Finally
                        If Not ExternalTrans Then SqlConn.Dispose()
                    End Try
                End Using
            End If

            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Servernow = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Integer Rentalcontract of one row. 0 is written like any other value, since the setter
    ''' applies no checks.
    ''' </summary>
    Public Property [Rentalcontract](
                           Serial As Integer,
                           Optional UpdateDB As Boolean = True,
                           Optional UpdateInternalObj As Boolean = True,
                           Optional DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                Return DataObj.Rentalcontract
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Rentalcontract
            End If
        End Get
        Set (value As Integer)
            If UpdateDB Then
                Dim SqlStr As New StringBuilder("Update Itemmoves set ")
                Dim Colname As String = GetColumnName(EnumColumns.Rentalcontract)
                SqlStr.Append("[").Append(Colname).Append("]=@").Append(Colname).Append(" where " & GetColumnName(EnumColumns.Serial) & "=").Append(Serial)
                Dim SqlConn As SqlConnection = Nothing
                Dim ExternalTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    SqlConn = New SqlConnection(ConStr)
                Else
                    SqlConn = DBTrans.Connection
                    ExternalTrans = True
                End If
                Using Command As New SqlCommand(SqlStr.ToString, SqlConn)
                    SqlStr = Nothing
                    Command.Parameters.AddWithValue("@" & Colname, value)
                    Try
                        If ExternalTrans = True Then
                            Command.Transaction = DBTrans
                        Else
                            SqlConn.Open()
                        End If
                        Command.ExecuteNonQuery()
                        If Not ExternalTrans Then SqlConn.Close()
                    Catch Ex As Exception
                        If ExternalTrans Then
                            Throw New Exception(Ex.Message, Ex)
                        End If
                        LogError(Ex, " ::Itemmoves.Rentalcontract")
                        Throw
                    Finally
                        If Not ExternalTrans Then SqlConn.Dispose()
                    End Try
                End Using
            End If

            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Rentalcontract = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Integer LinkedTransType of one row. A setter never loads the row, so it can write a Serial
    ''' that was never read, and the cache changes only if it already held that Serial.
    ''' </summary>
    Public Property [LinkedTransType](
                           Serial As Integer,
                           Optional UpdateDB As Boolean = True,
                           Optional UpdateInternalObj As Boolean = True,
                           Optional DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                Return DataObj.LinkedTransType
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).LinkedTransType
            End If
        End Get
        Set (value As Integer)
            If UpdateDB Then
                Dim SqlStr As New StringBuilder("Update Itemmoves set ")
                Dim Colname As String = GetColumnName(EnumColumns.LinkedTransType)
                SqlStr.Append("[").Append(Colname).Append("]=@").Append(Colname).Append(" where " & GetColumnName(EnumColumns.Serial) & "=").Append(Serial)
                Dim SqlConn As SqlConnection = Nothing
                Dim ExternalTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    SqlConn = New SqlConnection(ConStr)
                Else
                    SqlConn = DBTrans.Connection
                    ExternalTrans = True
                End If
                Using Command As New SqlCommand(SqlStr.ToString, SqlConn)
                    SqlStr = Nothing
                    Command.Parameters.AddWithValue("@" & Colname, value)
                    Try
                        If ExternalTrans = True Then
                            Command.Transaction = DBTrans
                        Else
                            SqlConn.Open()
                        End If
                        Command.ExecuteNonQuery()
                        If Not ExternalTrans Then SqlConn.Close()
                    Catch Ex As Exception
                        If ExternalTrans Then
                            Throw New Exception(Ex.Message, Ex)
                        End If
                        LogError(Ex, " ::Itemmoves.LinkedTransType")
                        Throw
                    Finally
                        If Not ExternalTrans Then SqlConn.Dispose()
                    End Try
                End Using
            End If

            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.LinkedTransType = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Integer LinkedTransID of one row. It is set separately from LinkedTransType, so a caller
    ''' changing both can keep them together only by passing the same DBTrans to both setters.
    ''' </summary>
    Public Property [LinkedTransID](
                           Serial As Integer,
                           Optional UpdateDB As Boolean = True,
                           Optional UpdateInternalObj As Boolean = True,
                           Optional DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                Return DataObj.LinkedTransID
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).LinkedTransID
            End If
        End Get
        Set (value As Integer)
            If UpdateDB Then
                Dim SqlStr As New StringBuilder("Update Itemmoves set ")
                Dim Colname As String = GetColumnName(EnumColumns.LinkedTransID)
                SqlStr.Append("[").Append(Colname).Append("]=@").Append(Colname).Append(" where " & GetColumnName(EnumColumns.Serial) & "=").Append(Serial)
                Dim SqlConn As SqlConnection = Nothing
                Dim ExternalTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    SqlConn = New SqlConnection(ConStr)
                Else
                    SqlConn = DBTrans.Connection
                    ExternalTrans = True
                End If
                Using Command As New SqlCommand(SqlStr.ToString, SqlConn)
                    SqlStr = Nothing
                    Command.Parameters.AddWithValue("@" & Colname, value)
                    Try
                        If ExternalTrans = True Then
                            Command.Transaction = DBTrans
                        Else
                            SqlConn.Open()
                        End If
                        Command.ExecuteNonQuery()
                        If Not ExternalTrans Then SqlConn.Close()
                    Catch Ex As Exception
                        If ExternalTrans Then
                            Throw New Exception(Ex.Message, Ex)
                        End If
                        LogError(Ex, " ::Itemmoves.LinkedTransID")
                        Throw
                    Finally
                        If Not ExternalTrans Then SqlConn.Dispose()
                    End Try
                End Using
            End If

            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.LinkedTransID = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Integer C1 of one row. The C1 code produced by GetC1C2_EmbeddedBarCode_BreakDown has the
    ''' same type, but no method in this class copies one into the other.
    ''' </summary>
    Public Property [C1](
                           Serial As Integer,
                           Optional UpdateDB As Boolean = True,
                           Optional UpdateInternalObj As Boolean = True,
                           Optional DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                Return DataObj.C1
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).C1
            End If
        End Get
        Set (value As Integer)
            If UpdateDB Then
                Dim SqlStr As New StringBuilder("Update Itemmoves set ")
                Dim Colname As String = GetColumnName(EnumColumns.C1)
                SqlStr.Append("[").Append(Colname).Append("]=@").Append(Colname).Append(" where " & GetColumnName(EnumColumns.Serial) & "=").Append(Serial)
                Dim SqlConn As SqlConnection = Nothing
                Dim ExternalTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    SqlConn = New SqlConnection(ConStr)
                Else
                    SqlConn = DBTrans.Connection
                    ExternalTrans = True
                End If
                Using Command As New SqlCommand(SqlStr.ToString, SqlConn)
                    SqlStr = Nothing
                    Command.Parameters.AddWithValue("@" & Colname, value)
                    Try
                        If ExternalTrans = True Then
                            Command.Transaction = DBTrans
                        Else
                            SqlConn.Open()
                        End If
                        Command.ExecuteNonQuery()
                        If Not ExternalTrans Then SqlConn.Close()
                    Catch Ex As Exception
                        If ExternalTrans Then
                            Throw New Exception(Ex.Message, Ex)
                        End If
                        LogError(Ex, " ::Itemmoves.C1")
                        Throw
                    Finally
                        If Not ExternalTrans Then SqlConn.Dispose()
                    End Try
                End Using
            End If

            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.C1 = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Integer C2 of one row, cached and written through like C1.
    ''' </summary>
    Public Property [C2](
                           Serial As Integer,
                           Optional UpdateDB As Boolean = True,
                           Optional UpdateInternalObj As Boolean = True,
                           Optional DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                Return DataObj.C2
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).C2
            End If
        End Get
        Set (value As Integer)
            If UpdateDB Then
                Dim SqlStr As New StringBuilder("Update Itemmoves set ")
                Dim Colname As String = GetColumnName(EnumColumns.C2)
                SqlStr.Append("[").Append(Colname).Append("]=@").Append(Colname).Append(" where " & GetColumnName(EnumColumns.Serial) & "=").Append(Serial)
                Dim SqlConn As SqlConnection = Nothing
                Dim ExternalTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    SqlConn = New SqlConnection(ConStr)
                Else
                    SqlConn = DBTrans.Connection
                    ExternalTrans = True
                End If
                Using Command As New SqlCommand(SqlStr.ToString, SqlConn)
                    SqlStr = Nothing
                    Command.Parameters.AddWithValue("@" & Colname, value)
                    Try
                        If ExternalTrans = True Then
                            Command.Transaction = DBTrans
                        Else
                            SqlConn.Open()
                        End If
                        Command.ExecuteNonQuery()
                        If Not ExternalTrans Then SqlConn.Close()
                    Catch Ex As Exception
                        If ExternalTrans Then
                            Throw New Exception(Ex.Message, Ex)
                        End If
                        LogError(Ex, " ::Itemmoves.C2")
                        Throw
                    Finally
                        If Not ExternalTrans Then SqlConn.Dispose()
                    End Try
                End Using
            End If

            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.C2 = value
            End If
        End Set
    End Property


    ''' <summary>
    ''' Columns of Itemmoves, in the same order as GetColumnName and itemmoveInfo; NoColumnName lets
    ''' a Criteria add brackets or an operation without naming a column.
    ''' </summary>
    Public Enum EnumColumns
        Serial
        Movedate
        Store
        Itemcode
        Qtyin
        Qtyout
        Price
        Document
        Posdoc
        Movecode
        Salestaxes
        Movetext
        Addvalue
        Batchno
        Discount
        Discountprecentage
        Remarks
        Qty2in
        Qty2out
        Relateditem
        Packsize
        Packcode
        Worker
        Avgbprice
        Servernow
        Rentalcontract
        LinkedTransType
        LinkedTransID
        C1
        C2
        ''' <summary>
        ''' Not a column. GetColumnName returns an empty string for it, and Getfilters writes no
        ''' column name when a criterion uses it.
        ''' </summary>
        NoColumnName
    End Enum


    ''' <summary>
    ''' Plain holder for one Itemmoves row. The three String fields start as empty strings, so a
    ''' column that was not read is never Nothing. Serial is Long, although the loading and saving
    ''' methods take an Integer serial.
    ''' </summary>
    Public Class itemmoveInfo
        Public Serial As Long
        Public Movedate As Integer
        Public Store As Integer
        Public Itemcode As Integer
        Public Qtyin As Decimal
        Public Qtyout As Decimal
        Public Price As Decimal
        Public Document As Integer
        Public Posdoc As Integer
        Public Movecode As Integer
        Public Salestaxes As Decimal
        Public Movetext As String = ""
        Public Addvalue As Decimal
        Public Batchno As String = ""
        Public Discount As Decimal
        Public Discountprecentage As Decimal
        Public Remarks As String = ""
        Public Qty2in As Decimal
        Public Qty2out As Decimal
        Public Relateditem As Integer
        Public Packsize As Decimal
        Public Packcode As Integer
        Public Worker As Integer
        Public Avgbprice As Decimal
        Public Servernow As Date
        Public Rentalcontract As Integer
        Public LinkedTransType As Integer
        Public LinkedTransID As Integer
        Public C1 As Integer
        Public C2 As Integer
    End Class


    ''' <summary>
    ''' Maps each member to the column name used in SQL text and in DataRow lookups. Every name
    ''' equals the member's own name, and Case Else gives the same through ToString. Callers put the
    ''' name into SQL both with and without square brackets, so a name that needs brackets would
    ''' fail in the places that leave them out.
    ''' </summary>
    Public Function GetColumnName(Col As EnumColumns) As String
        Select Case Col
            Case EnumColumns.Serial
                Return "Serial"
            Case EnumColumns.Movedate
                Return "Movedate"
            Case EnumColumns.Store
                Return "Store"
            Case EnumColumns.Itemcode
                Return "Itemcode"
            Case EnumColumns.Qtyin
                Return "Qtyin"
            Case EnumColumns.Qtyout
                Return "Qtyout"
            Case EnumColumns.Price
                Return "Price"
            Case EnumColumns.Document
                Return "Document"
            Case EnumColumns.Posdoc
                Return "Posdoc"
            Case EnumColumns.Movecode
                Return "Movecode"
            Case EnumColumns.Salestaxes
                Return "Salestaxes"
            Case EnumColumns.Movetext
                Return "Movetext"
            Case EnumColumns.Addvalue
                Return "Addvalue"
            Case EnumColumns.Batchno
                Return "Batchno"
            Case EnumColumns.Discount
                Return "Discount"
            Case EnumColumns.Discountprecentage
                Return "Discountprecentage"
            Case EnumColumns.Remarks
                Return "Remarks"
            Case EnumColumns.Qty2in
                Return "Qty2in"
            Case EnumColumns.Qty2out
                Return "Qty2out"
            Case EnumColumns.Relateditem
                Return "Relateditem"
            Case EnumColumns.Packsize
                Return "Packsize"
            Case EnumColumns.Packcode
                Return "Packcode"
            Case EnumColumns.Worker
                Return "Worker"
            Case EnumColumns.Avgbprice
                Return "Avgbprice"
            Case EnumColumns.Servernow
                Return "Servernow"
            Case EnumColumns.Rentalcontract
                Return "Rentalcontract"
            Case EnumColumns.LinkedTransType
                Return "LinkedTransType"
            Case EnumColumns.LinkedTransID
                Return "LinkedTransID"
            Case EnumColumns.C1
                Return "C1"
            Case EnumColumns.C2
                Return "C2"
            Case EnumColumns.NoColumnName
                ' Getfilters tests for this member before writing a name, so the empty string
                ' never reaches its SQL.
                Return ""
            Case Else
                Return Col.ToString
        End Select
    End Function

    ''' <summary>
    ''' Returns an ORDER BY clause beginning with " order by ", or an empty string when there are no
    ''' sort columns and RandomResults is False. Example: Movedate descending, then Serial, gives "
    ''' order by [Movedate] desc,[Serial]".
    ''' </summary>
    Private Function GetSortQuery(SortCols As List(Of SortColumn), Optional RandomResults As Boolean = False) As String
        Dim Out_ As New StringBuilder
        With Out_
            If IsNothing(SortCols) = False AndAlso SortCols.Count > 0 Then
                .Append(" order by ")
                For Each sCol In SortCols
                    .Append("[").Append(GetColumnName(sCol.Column)).Append("]").Append(IIf(sCol.IsDesc, " desc", "")).Append(",")
                Next
                ' Drops the comma after the last sort column.
                .Remove(.Length - 1, 1)
            End If
            If RandomResults Then
                If Out_.Length > 0 Then
                    ' Adding newid() after the real sort columns shuffles rows only among equal
                    ' sort keys.
                    .Append(",").Append("newid()")
                Else
                    ' With no sort columns, newid() alone gives a fully random order.
                    .Append(" order by newid() ")
                End If
            End If
        End With
        Return Out_.ToString
    End Function

    Private Function Getfilters(Filters As List(Of Criteria), ByRef PList As List(Of SqlParameter)) As String
        Dim Out_ As New StringBuilder()
        If IsNothing(Filters) = False Then

            With Out_
                Dim ApplyFilter As Boolean = True
                For Each Fillter In Filters
                    ApplyFilter = True
                    ' A RangeValues criterion whose RangeInfo is disabled is skipped entirely,
                    ' connector and brackets included, so a bracket set on such a criterion
                    ' disappears with it.
                    If Fillter.DataType = EnumDataType.RangeValues Then
                        If IsNothing(Fillter.KeyValue) = False Then
                            ApplyFilter = DirectCast(Fillter.KeyValue, RangeInfo).Enable
                        End If
                    End If
                    If ApplyFilter = True Then
                        Select Case Fillter.ConditionType
                            Case EnumCondition_And_Or.And_
                                .Append(" and ")
                                Exit Select
                            Case EnumCondition_And_Or.OR_
                                .Append(" or ")
                                Exit Select
                            Case EnumCondition_And_Or.Empty_
                                Exit Select
                        End Select

                        ' Brackets belong to criteria: OpenBracket goes before this criterion's
                        ' column, and CloseBracket after its value. Example: A with And_ and
                        ' OpenBracket, then B with OR_ and CloseBracket, give and (A or B).
                        Select Case Fillter.Position
                            Case EnumConditionPosition.OpenBracket
                                .Append("(")
                                Exit Select
                        End Select

                        ' For Contains, the operation text comes first and opens a bracket around
                        ' column and value, which is closed after the value.
                        Select Case Fillter.Operation
                            Case EnumOperation.Contains
                                .Append(GetOperation(Fillter.Operation)).Append("(")
                                Exit Select
                        End Select

                        If Fillter.ColName <> EnumColumns.NoColumnName Then
                            .Append(GetColumnName(Fillter.ColName))
                        End If

                        Select Case Fillter.Operation
                            Case EnumOperation.Contains
                                .Append(", ")
                            ' NO_Operation writes nothing between the column and the value.
                            Case EnumOperation.NO_Operation
                                'Nothing
                            Case Else
                                .Append(GetOperation(Fillter.Operation))
                        End Select
                        Select Case Fillter.DataType
                            Case EnumDataType.Txt
                                Select Case Fillter.Operation
                                    Case EnumOperation.Contains
                                        ' A Txt parameter is named by AddFilterParameter and numbered
                                        ' by its place in PList, so several Txt criteria per column
                                        ' can appear in a query. Contains values are first rebuilt
                                        ' by GetSearchQuery.
                                        .Append(AddFilterParameter(GetSearchQuery(Fillter.KeyValue.ToString, Fillter.ContainsType), PList))
                                    Case Else
                                        .Append(AddFilterParameter(Fillter.KeyValue.ToString, PList))
                                End Select
                                Exit Select
                            Case EnumDataType.ListOfInteger
                                ' GetSerialsStrFromList turns the integer list into text, which is
                                ' written into the SQL itself rather than as parameters.
                                .Append(GetSerialsStrFromList(CType(Fillter.KeyValue, List(Of Integer))))
                                Exit Select
                            Case EnumDataType.Int
                                ' Int values are written as literal numbers; CType fails for a
                                ' value that cannot be converted to Integer.
                                .Append(CType(Fillter.KeyValue, Integer))
                                Exit Select
                            Case EnumDataType.RangeValues
                                ' Always True at this point, since disabled ranges were skipped
                                ' above. The two bounds become separate parameters joined by And,
                                ' for example @f2 And @f3, after the operation text.
                                If ApplyFilter = True Then
                                    With CType(Fillter.KeyValue, RangeInfo)
                                        Out_.Append(AddFilterParameter(.FromValue, PList)).Append(" And ").Append(AddFilterParameter(.ToValue, PList))
                                    End With
                                End If
                                Exit Select
                            ' No_DATA ends the criterion after the operation text, with no value.
                            Case EnumDataType.No_DATA
                                'Nothing
                                Exit Select
                            Case Else
                                ' Any other data type passes KeyValue as a parameter, and
                                ' AddFilterParameter turns Nothing into NULL.
                                .Append(AddFilterParameter(Fillter.KeyValue, PList))
                                Exit Select
                        End Select

                        Select Case Fillter.Operation
                            Case EnumOperation.Contains
                                ' Closes the bracket opened after the Contains operation text.
                                .Append(")")
                        End Select
                        Select Case Fillter.Position
                            Case EnumConditionPosition.CloseBracket
                                .Append(")")
                                Exit Select
                        End Select
                    End If

                Next

            End With
        End If
        Return Out_.ToString
    End Function

    Private Function AddFilterParameter(Value As Object, ByRef PList As List(Of SqlParameter)) As String
        Dim PName As String = "@f" & PList.Count
        PList.Add(New SqlParameter(PName, If(Value, DBNull.Value)))
        Return PName
    End Function

    ''' <summary>
    ''' Rebuilds free text for a Contains filter. Words outside double quotes are joined by And or
    ''' Or as ContainsType says, and words inside a quoted phrase are joined by near. Example with
    ''' And_: red "big cup" now gives red And "big near cup" And now. Any other ContainsType writes
    ''' nothing between unquoted words, so they run together.
    ''' </summary>
    Private Function GetSearchQuery(Str As String, Optional ContainsType As EnumCondition_And_Or = EnumCondition_And_Or.And_) As String
        Dim Out_ As New StringBuilder()
        ' Splitting on spaces drops the empty word a double space would give, so "a  b" becomes
        ' "a And b".
        Dim Words() As String = Str.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        Dim i As Integer = 0
        Dim IsBetweenQouts As Boolean = False
        With Out_
            While i < Words.Length
                If i <> 0 Then
                    If IsBetweenQouts Then
                        ' No near is written next to a word that is a lone quote mark, so a phrase
                        ' typed with spaces inside its quotes gets no near against the quote
                        ' itself.
                        If Words(i - 1) <> """" And Words(i) <> """" Then
                            .Append(" near ")
                        End If
                    Else
                        Select Case ContainsType
                            Case SoftexDAO.EnumCondition_And_Or.And_
                                .Append(" And ")
                            Case SoftexDAO.EnumCondition_And_Or.OR_
                                .Append(" Or ")
                        End Select
                    End If

                End If

                ' A word with an odd number of quotes toggles the phrase state, so one holding two
                ' quotes, as "abc" does, leaves it as it was.
                If (Words(i).Length - Words(i).Replace("""", "").Length) Mod 2 = 1 Then
                    If IsBetweenQouts = True Then
                        IsBetweenQouts = False
                    Else
                        IsBetweenQouts = True
                    End If
                End If

                ' Words are copied unchanged, quote marks included.
                Out_.Append(Words(i))
                i = i + 1
            End While
        End With
        Return Out_.ToString
    End Function

    ''' <summary>
    ''' One filter condition for Getfilters: the column, how its value is written, the value, the
    ''' operation, the connector to the text before it, an optional bracket and, for Contains, how
    ''' the searched words are joined.
    ''' </summary>
    Public Class Criteria
        Public ColName As EnumColumns
        Public DataType As SoftexDAO.EnumDataType
        ''' <summary>
        ''' With the empty constructor, KeyValue starts as a bare Object, not Nothing.
        ''' </summary>
        Public KeyValue As Object = New Object
        Public Operation As SoftexDAO.EnumOperation
        Public ConditionType As SoftexDAO.EnumCondition_And_Or
        Public Position As SoftexDAO.EnumConditionPosition
        Public ContainsType As SoftexDAO.EnumCondition_And_Or
        Sub New()
        End Sub
        ''' <summary>
        ''' The optional arguments default to an And connector, no brackets, and And between
        ''' searched words.
        ''' </summary>
        Sub New(Column As EnumColumns, DataType_ As SoftexDAO.EnumDataType, Value As Object, Operation_ As SoftexDAO.EnumOperation, Optional CondType As SoftexDAO.EnumCondition_And_Or = SoftexDAO.EnumCondition_And_Or.And_, Optional ConditionPosition As SoftexDAO.EnumConditionPosition = SoftexDAO.EnumConditionPosition.NoBrackets, Optional ContainsSearchType As SoftexDAO.EnumCondition_And_Or = SoftexDAO.EnumCondition_And_Or.And_)
            ColName = Column
            DataType = DataType_
            KeyValue = Value
            Operation = Operation_
            ConditionType = CondType
            Position = ConditionPosition
            ContainsType = ContainsSearchType
        End Sub
    End Class

    ''' <summary>
    ''' One ORDER BY entry for GetSortQuery; IsDesc adds desc after the bracketed column name.
    ''' </summary>
    Public Class SortColumn
        Public Column As EnumColumns
        Public IsDesc As Boolean = False
        Sub New(Col As EnumColumns, Optional IsDescending As Boolean = False)
            Column = Col
            IsDesc = IsDescending
        End Sub
    End Class

    ''' <summary>
    ''' Removes common words, single digits and single letters, matching whole words
    ''' without regard to case. Each match is replaced by a space, then runs of whitespace are
    ''' collapsed and the result is trimmed. For example, "The box of 3 red cups" becomes "box red
    ''' cups".
    ''' </summary>
    Public Function StripNoiseWords(ByVal s As String) As String
        ' An alternation of whole words. The optional whitespace on each side lets a match take
        ' one adjacent space with it.
        Dim NoiseWords As String = "\s?\b(?:about|1|after|2|all|also|3|an|4|and|5|another|6|any|7|are|8|as|9|at|0|be|$|because|been|before|being|between|both|but|by|came|can|come|could|did|do|does|each|else|for|from|get|got|has|had|he|have|her|here|him|himself|his|how|if|in|into|is|it|its|just|like|make|many|me|might|more|most|much|must|my|never|no|now|of|on|only|or|other|our|out|over|re|said|same|see|should|since|so|some|still|such|take|than|that|the|their|them|then|there|these|they|this|those|through|to|too|under|up|use|very|want|was|way|we|well|were|what|when|where|which|while|who|will|with|would|you|your|a|b|c|d|e|f|g|h|i|j|k|l|m|n|o|p|q|r|s|t|u|v|w|x|y|z)\b\s?"
        ' Each match becomes a single space, and with IgnoreCase, The and THE are removed just
        ' like the.
        Dim CleanedStr As String = System.Text.RegularExpressions.Regex.Replace(s, NoiseWords, " ", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        'remove duplicate spaces
        CleanedStr = System.Text.RegularExpressions.Regex.Replace(CleanedStr, "\s+", " ")
        ' Adjacent noise words each leave a space, so box of the cup is box, two spaces, cup
        ' before the collapse above; the trim removes spaces left by words at either end.
        Return CleanedStr.Trim
    End Function

#Region "IDisposable Support"
    ''' <summary>
    ''' Set by the first Dispose(disposing) call, so later calls skip the cleanup.
    ''' </summary>
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' The cached row is the only state this class itself holds, since connections are opened
        ' and closed within each call. The disposing flag is not consulted.
        If Not Me.disposedValue Then
            DataObj = Nothing
        End If
        ' No other method checks disposedValue, so the instance still works after Dispose, and a
        ' getter fills the cache again.
        Me.disposedValue = True
    End Sub


    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' Result of GetC1C2_EmbeddedBarCode_BreakDown. IsItemFound becomes True only when that method
    ''' slices out a main code; the constructor never sets it.
    ''' </summary>
    Public Class EmbeddedBarCode_BreakDown
        Public ItemMainCode As String = ""
        Public ItemMoveC1_Code As Integer = 0
        Public ItemMoveC2_Code As Integer = 0
        Public IsItemFound As Boolean = False

        Public Sub New(ItemMainCode_ As String, ItemMoveC1_ As Integer, ItemMoveC2_ As Integer)
            ItemMainCode = ItemMainCode_
            ItemMoveC1_Code = ItemMoveC1_
            ItemMoveC2_Code = ItemMoveC2_
        End Sub
    End Class

#End Region


End Class
