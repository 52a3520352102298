Imports System.Data.SqlClient
Imports System.Text

''' <summary>
''' Besides what it hands to SoftexDAO, the only state this class adds is the DataObj cache and the
''' disposed flag. Connections are created per call, so Dispose has no connection to close and only
''' drops the cache.
''' </summary>
Public Class Documents_DAO
    Inherits SoftexDAO
    Implements IDisposable

    ' to detect redundant calls
    Private disposedValue As Boolean = False

    ''' <summary>
    ''' The one cached document behind every indexed property, filled by LoadItem. A getter
    ''' returns this object's field only for the Serial it holds, and loads any other Serial. The
    ''' cache lasts until LoadItem or Dispose replaces or clears it.
    ''' </summary>
    Dim DataObj As documentInfo = Nothing

#Region "Properties"

    ''' <summary>
    ''' Result type of DeleteItem. Error_ is the zero value, so a variable of this type left at
    ''' Nothing reads as Error_.
    ''' </summary>
    Public Enum EnumDeleteDocument
        Error_ = 0
        Success = 1
    End Enum

    ''' <summary>
    ''' One member per column of Documents, plus NoColumnName. GetColumnName returns string literals
    ''' equal to the member names, so renaming a member leaves the SQL unchanged, except for
    ''' GetDataTable's row-number fallback, which finds Serial by the text "serial". Movedate is the
    ''' zero value, which is what a field of this type left at Nothing holds.
    ''' </summary>
    Public Enum EnumColumns
        Movedate
        Serial
        Code
        Doctype
        Store
        Sidecode
        Amount
        Salestaxes
        Discount
        Additions
        Remarks
        Scode
        Movetext
        Basedocument
        Salesman
        Hasmovement
        Pos
        Servernow
        Safemove
        Discount1
        Discount2
        Duedate
        Docclass
        Discount3
        Shift
        Cc
        Coin
        Coinrate
        Activity
        Visatype
        Visano
        Visacustomername
        Visacommission
        InventorySideCode
        Vehicle
        VisaPayment
        ''' <summary>
        ''' Used as a Criteria column, GetColumnName gives "" and Getfilters writes no column at
        ''' all, so the criterion contributes only its connector, brackets, operation and value.
        ''' </summary>
        NoColumnName
    End Enum


    ''' <summary>
    ''' One ORDER BY entry for GetSortQuery. A list of these is written in list order, so the first
    ''' entry is the primary sort key and later ones break ties.
    ''' </summary>
    Public Class SortColumn
        ''' <summary>
        ''' Left at Nothing, the column is the enum's zero member, Movedate.
        ''' </summary>
        Public Column As EnumColumns = Nothing
        Public IsDesc As Boolean = False

        Public Sub New(ByVal Col As EnumColumns, Optional ByVal IsDescending As Boolean = False)
            Me.Column = Col
            Me.IsDesc = IsDescending
        End Sub
    End Class

    ''' <summary>
    ''' One condition for Getfilters. ConditionType is the connector written before it, Position
    ''' adds an opening or closing bracket, DataType picks how KeyValue is written, and ContainsType
    ''' only matters for a Contains operation on text.
    ''' </summary>
    Public Class Criteria
        ''' <summary>
        ''' Left at Nothing this is Movedate, the enum's zero member, not NoColumnName.
        ''' </summary>
        Public ColName As EnumColumns = Nothing 'The Column Name 
        Public DataType As EnumDataType = Nothing   'Value Data Type
        ''' <summary>
        ''' The placeholder New Object is replaced by the constructor. With the empty constructor,
        ''' KeyValue must be set before use when DataType writes a value, since for example CInt of
        ''' a plain Object throws.
        ''' </summary>
        Public KeyValue As Object = New Object   'Search Value
        Public Operation As EnumOperation = Nothing  'Example Equal,Like...etc.
        Public ConditionType As EnumCondition_And_Or = Nothing
        Public Position As EnumConditionPosition = Nothing
        Public ContainsType As EnumCondition_And_Or

        ''' <summary>
        ''' Leaves every field at its default, so the connector is the zero value of
        ''' EnumCondition_And_Or; the other constructor defaults it to And_ with NoBrackets instead.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' The defaults give a plain connector-and-condition with no brackets. For example, New
        ''' Criteria(EnumColumns.Store, EnumDataType.Int, 3, op) writes " and Store", then the
        ''' operation text, then the literal 3.
        ''' </summary>
        Public Sub New(ByVal Column As EnumColumns, ByVal DataType_ As EnumDataType, _
                       ByVal Value As Object, _
                       ByVal Operation_ As EnumOperation, Optional ByVal CondType As EnumCondition_And_Or = EnumCondition_And_Or.And_, Optional ByVal ConditionPosition As EnumConditionPosition = EnumConditionPosition.NoBrackets, _
                       Optional ByVal ContainsSearchType As EnumCondition_And_Or = EnumCondition_And_Or.And_)
            Me.ColName = Column
            Me.DataType = DataType_
            Me.KeyValue = Value
            Me.Operation = Operation_
            Me.ConditionType = CondType
            Me.Position = ConditionPosition
            Me.ContainsType = ContainsSearchType
        End Sub
    End Class

    'Add any extra property need in your Pages and not saved in DB
    Public Class documentInfo

        ''' <summary>
        ''' Fields match the EnumColumns members one to one, minus NoColumnName. The loaders set a
        ''' field only when its column was read and is not NULL, so an unread or NULL column leaves
        ''' numbers at 0, strings at "" and Servernow at Date's default.
        ''' </summary>
        Public Movedate As Integer
        Public Serial As Integer
        Public Code As Integer
        Public Doctype As Integer
        Public Store As Integer
        Public Sidecode As Integer
        Public Amount As Decimal
        Public Salestaxes As Decimal
        Public Discount As Decimal
        Public Additions As Decimal
        ''' <summary>
        ''' Starts as "" rather than Nothing, so a NULL or unrequested Remarks reads as an empty
        ''' string; Movetext, Visano and Visacustomername follow the same rule.
        ''' </summary>
        Public Remarks As String = ""
        Public Scode As Integer
        Public Movetext As String = ""
        Public Basedocument As Integer
        Public Salesman As Integer
        Public Hasmovement As Integer
        Public Pos As Integer
        Public Servernow As Date
        Public Safemove As Integer
        Public Discount1 As Decimal
        Public Discount2 As Decimal
        Public Duedate As Integer
        Public Docclass As Integer
        Public Discount3 As Decimal
        Public Shift As Integer
        Public Cc As Integer
        Public Coin As Integer
        Public Coinrate As Decimal
        Public Activity As Integer
        Public Visatype As Integer
        Public Visano As String = ""
        Public Visacustomername As String = ""
        Public Visacommission As Decimal
        Public InventorySideCode As Integer
        Public Vehicle As Integer
        Public VisaPayment As Decimal
    End Class

#End Region

    ''' <summary>
    ''' Hands both values to SoftexDAO. The methods here open their connections from ConStr and
    ''' report failures through LogError, both taken from that base.
    ''' </summary>
    Public Sub New(ByVal _ConStr As String, ByVal _DBName As String)
        MyBase.New(_ConStr, _DBName)
    End Sub

    ''' <summary>
    ''' Reads one row by Serial into a new documentInfo. On a match, Serial is copied from the
    ''' argument and each non-NULL column is converted with CInt, CDec, CStr or CDate. With no
    ''' match, the object keeps Serial 0 and all defaults. On any exception, the error is logged and
    ''' the result is Nothing. Unless UpdateInternalObj is False, the result becomes the DataObj
    ''' cache that the indexed properties read, Nothing included.
    ''' </summary>
    Public Function LoadItem(ByVal Serial As Integer, Optional ByVal UpdateInternalObj As Boolean = True) As documentInfo

        Dim ItemObj As New documentInfo

        Using conx As New SqlConnection(ConStr)
            ' The Serial value travels as a parameter; only the fixed column name from
            ' GetColumnName is spliced into the text, giving select * from [Documents] where
            ' [Serial]=@Serial.
            Using cmd As New SqlCommand("select * from [Documents] where [" & GetColumnName(EnumColumns.Serial) & "]=@Serial", conx)
                cmd.Parameters.AddWithValue("@Serial", Serial)
                Try
                    conx.Open()
                    Dim Dr As SqlDataReader = cmd.ExecuteReader()
                    ' Only the first row is read; any further rows with the same Serial are
                    ' ignored.
                    If (Dr.Read() = True) Then
                        ' Serial is set only on a match. A caller can therefore tell a found row,
                        ' whose Serial equals the argument, from a miss, whose Serial stays 0.
                        ItemObj.Serial = Serial
                        ' Each column is tested with IsDBNull before conversion because CInt and
                        ' the other conversions throw on DBNull; a NULL column keeps the
                        ' documentInfo default instead.
                        If Not IsDBNull(Dr.Item(GetColumnName(EnumColumns.Movedate))) Then ItemObj.Movedate = CInt(Dr.Item(GetColumnName(EnumColumns.Movedate)))
                        If Not IsDBNull(Dr.Item(GetColumnName(EnumColumns.Code))) Then ItemObj.Code = CInt(Dr.Item(GetColumnName(EnumColumns.Code)))
                        If Not IsDBNull(Dr.Item(GetColumnName(EnumColumns.Doctype))) Then ItemObj.Doctype = CInt(Dr.Item(GetColumnName(EnumColumns.Doctype)))
                        If Not IsDBNull(Dr.Item(GetColumnName(EnumColumns.Store))) Then ItemObj.Store = CInt(Dr.Item(GetColumnName(EnumColumns.Store)))
                        If Not IsDBNull(Dr.Item(GetColumnName(EnumColumns.Sidecode))) Then ItemObj.Sidecode = CInt(Dr.Item(GetColumnName(EnumColumns.Sidecode)))
                        If Not IsDBNull(Dr.Item(GetColumnName(EnumColumns.Amount))) Then ItemObj.Amount = CDec(Dr.Item(GetColumnName(EnumColumns.Amount)))
                        If Not IsDBNull(Dr.Item(GetColumnName(EnumColumns.Salestaxes))) Then ItemObj.Salestaxes = CDec(Dr.Item(GetColumnName(EnumColumns.Salestaxes)))
                        If Not IsDBNull(Dr.Item(GetColumnName(EnumColumns.Discount))) Then ItemObj.Discount = CDec(Dr.Item(GetColumnName(EnumColumns.Discount)))
                        If Not IsDBNull(Dr.Item(GetColumnName(EnumColumns.Additions))) Then ItemObj.Additions = CDec(Dr.Item(GetColumnName(EnumColumns.Additions)))
                        If Not IsDBNull(Dr.Item(GetColumnName(EnumColumns.Remarks))) Then ItemObj.Remarks = CStr(Dr.Item(GetColumnName(EnumColumns.Remarks)))
                        If Not IsDBNull(Dr.Item(GetColumnName(EnumColumns.Scode))) Then ItemObj.Scode = CInt(Dr.Item(GetColumnName(EnumColumns.Scode)))
                        If Not IsDBNull(Dr.Item(GetColumnName(EnumColumns.Movetext))) Then ItemObj.Movetext = CStr(Dr.Item(GetColumnName(EnumColumns.Movetext)))
                        If Not IsDBNull(Dr.Item(GetColumnName(EnumColumns.Basedocument))) Then ItemObj.Basedocument = CInt(Dr.Item(GetColumnName(EnumColumns.Basedocument)))
                        If Not IsDBNull(Dr.Item(GetColumnName(EnumColumns.Salesman))) Then ItemObj.Salesman = CInt(Dr.Item(GetColumnName(EnumColumns.Salesman)))
                        If Not IsDBNull(Dr.Item(GetColumnName(EnumColumns.Hasmovement))) Then ItemObj.Hasmovement = CInt(Dr.Item(GetColumnName(EnumColumns.Hasmovement)))
                        If Not IsDBNull(Dr.Item(GetColumnName(EnumColumns.Pos))) Then ItemObj.Pos = CInt(Dr.Item(GetColumnName(EnumColumns.Pos)))
                        ' CDate keeps the column value as a Date, unlike Movedate and Duedate,
                        ' which this class holds as Integers.
                        If Not IsDBNull(Dr.Item(GetColumnName(EnumColumns.Servernow))) Then ItemObj.Servernow = CDate(Dr.Item(GetColumnName(EnumColumns.Servernow)))
                        If Not IsDBNull(Dr.Item(GetColumnName(EnumColumns.Safemove))) Then ItemObj.Safemove = CInt(Dr.Item(GetColumnName(EnumColumns.Safemove)))
                        If Not IsDBNull(Dr.Item(GetColumnName(EnumColumns.Discount1))) Then ItemObj.Discount1 = CDec(Dr.Item(GetColumnName(EnumColumns.Discount1)))
                        If Not IsDBNull(Dr.Item(GetColumnName(EnumColumns.Discount2))) Then ItemObj.Discount2 = CDec(Dr.Item(GetColumnName(EnumColumns.Discount2)))
                        If Not IsDBNull(Dr.Item(GetColumnName(EnumColumns.Duedate))) Then ItemObj.Duedate = CInt(Dr.Item(GetColumnName(EnumColumns.Duedate)))
                        If Not IsDBNull(Dr.Item(GetColumnName(EnumColumns.Docclass))) Then ItemObj.Docclass = CInt(Dr.Item(GetColumnName(EnumColumns.Docclass)))
                        If Not IsDBNull(Dr.Item(GetColumnName(EnumColumns.Discount3))) Then ItemObj.Discount3 = CDec(Dr.Item(GetColumnName(EnumColumns.Discount3)))
                        If Not IsDBNull(Dr.Item(GetColumnName(EnumColumns.Shift))) Then ItemObj.Shift = CInt(Dr.Item(GetColumnName(EnumColumns.Shift)))
                        If Not IsDBNull(Dr.Item(GetColumnName(EnumColumns.Cc))) Then ItemObj.Cc = CInt(Dr.Item(GetColumnName(EnumColumns.Cc)))
                        If Not IsDBNull(Dr.Item(GetColumnName(EnumColumns.Coin))) Then ItemObj.Coin = CInt(Dr.Item(GetColumnName(EnumColumns.Coin)))
                        If Not IsDBNull(Dr.Item(GetColumnName(EnumColumns.Coinrate))) Then ItemObj.Coinrate = CDec(Dr.Item(GetColumnName(EnumColumns.Coinrate)))
                        If Not IsDBNull(Dr.Item(GetColumnName(EnumColumns.Activity))) Then ItemObj.Activity = CInt(Dr.Item(GetColumnName(EnumColumns.Activity)))
                        If Not IsDBNull(Dr.Item(GetColumnName(EnumColumns.Visatype))) Then ItemObj.Visatype = CInt(Dr.Item(GetColumnName(EnumColumns.Visatype)))
                        If Not IsDBNull(Dr.Item(GetColumnName(EnumColumns.Visano))) Then ItemObj.Visano = CStr(Dr.Item(GetColumnName(EnumColumns.Visano)))
                        If Not IsDBNull(Dr.Item(GetColumnName(EnumColumns.Visacustomername))) Then ItemObj.Visacustomername = CStr(Dr.Item(GetColumnName(EnumColumns.Visacustomername)))
                        If Not IsDBNull(Dr.Item(GetColumnName(EnumColumns.Visacommission))) Then ItemObj.Visacommission = CDec(Dr.Item(GetColumnName(EnumColumns.Visacommission)))
                        If Not IsDBNull(Dr.Item(GetColumnName(EnumColumns.InventorySideCode))) Then ItemObj.InventorySideCode = CInt(Dr.Item(GetColumnName(EnumColumns.InventorySideCode)))
                        If Not IsDBNull(Dr.Item(GetColumnName(EnumColumns.Vehicle))) Then ItemObj.Vehicle = CInt(Dr.Item(GetColumnName(EnumColumns.Vehicle)))
                        If Not IsDBNull(Dr.Item(GetColumnName(EnumColumns.VisaPayment))) Then ItemObj.VisaPayment = CDec(Dr.Item(GetColumnName(EnumColumns.VisaPayment)))
                    End If
                    ' These explicit closes run only on success. After an exception, the Using
                    ' blocks still dispose the command and the connection.
                    Dr.Close()
                    Dr = Nothing
                    conx.Close()
                Catch ex As Exception
                    LogError(ex, " :: Documents.LoadItem")
                    ' A failed load returns Nothing, not an empty object, so callers must test for
                    ' Nothing. With UpdateInternalObj left True, the cache is cleared as well.
                    ItemObj = Nothing
                End Try
            End Using
        End Using

        ' With UpdateInternalObj False, the caller gets a fresh object and the cache keeps
        ' whatever row it held before.
        If UpdateInternalObj Then
            DataObj = ItemObj
        End If

        Return ItemObj
    End Function

    ''' <summary>
    ''' Writes a whole row. Serial 0 means insert, and the new identity comes back as the result's
    ''' code; any other Serial updates that row in place. Failures never throw out of here, even
    ''' inside a caller's transaction. They are logged and reported as Result.Error_ or, for SQL
    ''' error 2601, Result.SavedBefore, so the owner of a transaction must check the result before
    ''' committing.
    ''' </summary>
    Public Function SaveData(ByVal Serial As Integer, ByVal Movedate As Integer, ByVal Code As Integer, ByVal Doctype As Integer, ByVal Store As Integer, ByVal Sidecode As Integer, ByVal Amount As Decimal, ByVal Salestaxes As Decimal, ByVal Discount As Decimal, ByVal Additions As Decimal, ByVal Remarks As String, ByVal Scode As Integer, ByVal Movetext As String, ByVal Basedocument As Integer, ByVal Salesman As Integer, ByVal Hasmovement As Integer, ByVal Pos As Integer, ByVal Servernow As Date, ByVal Safemove As Integer, ByVal Discount1 As Decimal, ByVal Discount2 As Decimal, ByVal Duedate As Integer, ByVal Docclass As Integer, ByVal Discount3 As Decimal, ByVal Shift As Integer, ByVal Cc As Integer, ByVal Coin As Integer, ByVal Coinrate As Decimal, ByVal Activity As Integer, ByVal Visatype As Integer, ByVal Visano As String, ByVal Visacustomername As String, ByVal Visacommission As Decimal, ByVal InventorySideCode As Integer, ByVal Vehicle As Integer, ByVal VisaPayment As Decimal, Optional ByRef DBTrans As SqlTransaction = Nothing) As SaveResult
        Dim Res As New SaveResult
        Dim Conx As SqlConnection = Nothing
        Dim IsTrans As Boolean = False
        ' With a transaction, the command runs on the transaction's connection, which the caller
        ' has already opened. Without one, a new connection is built from ConStr and is opened,
        ' closed and disposed here.
        If IsNothing(DBTrans) Then
            Conx = New SqlConnection(ConStr)
        Else
            Conx = DBTrans.Connection
            IsTrans = True
        End If

        Dim sql As New StringBuilder
        ' The statement is chosen only by Serial being 0. A nonzero Serial that matches no row
        ' still runs its UPDATE without error and is reported as Success.
        If Serial = 0 Then
            ' Every column except Serial is listed, so Serial is left to the database. set
            ' @newcode=@@identity copies the identity value last generated in this session into
            ' the output parameter read below; for example, a new row given identity 501 makes the
            ' result carry 501.
            sql.Append("Insert Into Documents ([").Append(GetColumnName(EnumColumns.Movedate)).Append("],[").Append(GetColumnName(EnumColumns.Code)).Append("],[").Append(GetColumnName(EnumColumns.Doctype)).Append("],[").Append(GetColumnName(EnumColumns.Store)).Append("],[").Append(GetColumnName(EnumColumns.Sidecode)).Append("],[").Append(GetColumnName(EnumColumns.Amount)).Append("],[").Append(GetColumnName(EnumColumns.Salestaxes)).Append("],[").Append(GetColumnName(EnumColumns.Discount)).Append("],[").Append(GetColumnName(EnumColumns.Additions)).Append("],[").Append(GetColumnName(EnumColumns.Remarks)).Append("],[").Append(GetColumnName(EnumColumns.Scode)).Append("],[").Append(GetColumnName(EnumColumns.Movetext)).Append("],[").Append(GetColumnName(EnumColumns.Basedocument)).Append("],[").Append(GetColumnName(EnumColumns.Salesman)).Append("],[").Append(GetColumnName(EnumColumns.Hasmovement)).Append("],[").Append(GetColumnName(EnumColumns.Pos)).Append("],[").Append(GetColumnName(EnumColumns.Servernow)).Append("],[").Append(GetColumnName(EnumColumns.Safemove)).Append("],[").Append(GetColumnName(EnumColumns.Discount1)).Append("],[").Append(GetColumnName(EnumColumns.Discount2)).Append("],[").Append(GetColumnName(EnumColumns.Duedate)).Append("],[").Append(GetColumnName(EnumColumns.Docclass)).Append("],[").Append(GetColumnName(EnumColumns.Discount3)).Append("],[").Append(GetColumnName(EnumColumns.Shift)).Append("],[").Append(GetColumnName(EnumColumns.Cc)).Append("],[").Append(GetColumnName(EnumColumns.Coin)).Append("],[").Append(GetColumnName(EnumColumns.Coinrate)).Append("],[").Append(GetColumnName(EnumColumns.Activity)).Append("],[").Append(GetColumnName(EnumColumns.Visatype)).Append("],[").Append(GetColumnName(EnumColumns.Visano)).Append("],[").Append(GetColumnName(EnumColumns.Visacustomername)).Append("],[").Append(GetColumnName(EnumColumns.Visacommission)).Append("],[").Append(GetColumnName(EnumColumns.InventorySideCode)).Append("],[").Append(GetColumnName(EnumColumns.Vehicle)).Append("],[").Append(GetColumnName(EnumColumns.VisaPayment)).Append("]) Values (@Movedate,@Code,@Doctype,@Store,@Sidecode,@Amount,@Salestaxes,@Discount,@Additions,@Remarks,@Scode,@Movetext,@Basedocument,@Salesman,@Hasmovement,@Pos,@Servernow,@Safemove,@Discount1,@Discount2,@Duedate,@Docclass,@Discount3,@Shift,@Cc,@Coin,@Coinrate,@Activity,@Visatype,@Visano,@Visacustomername,@Visacommission,@InventorySideCode,@Vehicle,@VisaPayment) set @newcode=@@identity")
        Else
            ' All columns except Serial are overwritten with the arguments, so every field must be
            ' supplied, not just the changed ones. Saving a documentInfo from GetListDataObj that
            ' read only some columns would write its defaults into the rest.
            sql.Append("UPDATE Documents SET [").Append(GetColumnName(EnumColumns.Movedate)).Append("]= @Movedate,[").Append(GetColumnName(EnumColumns.Code)).Append("]= @Code,[").Append(GetColumnName(EnumColumns.Doctype)).Append("]= @Doctype,[").Append(GetColumnName(EnumColumns.Store)).Append("]= @Store,[").Append(GetColumnName(EnumColumns.Sidecode)).Append("]= @Sidecode,[").Append(GetColumnName(EnumColumns.Amount)).Append("]= @Amount,[").Append(GetColumnName(EnumColumns.Salestaxes)).Append("]= @Salestaxes,[").Append(GetColumnName(EnumColumns.Discount)).Append("]= @Discount,[").Append(GetColumnName(EnumColumns.Additions)).Append("]= @Additions,[").Append(GetColumnName(EnumColumns.Remarks)).Append("]= @Remarks,[").Append(GetColumnName(EnumColumns.Scode)).Append("]= @Scode,[").Append(GetColumnName(EnumColumns.Movetext)).Append("]= @Movetext,[").Append(GetColumnName(EnumColumns.Basedocument)).Append("]= @Basedocument,[").Append(GetColumnName(EnumColumns.Salesman)).Append("]= @Salesman,[").Append(GetColumnName(EnumColumns.Hasmovement)).Append("]= @Hasmovement,[").Append(GetColumnName(EnumColumns.Pos)).Append("]= @Pos,[").Append(GetColumnName(EnumColumns.Servernow)).Append("]= @Servernow,[").Append(GetColumnName(EnumColumns.Safemove)).Append("]= @Safemove,[").Append(GetColumnName(EnumColumns.Discount1)).Append("]= @Discount1,[").Append(GetColumnName(EnumColumns.Discount2)).Append("]= @Discount2,[").Append(GetColumnName(EnumColumns.Duedate)).Append("]= @Duedate,[").Append(GetColumnName(EnumColumns.Docclass)).Append("]= @Docclass,[").Append(GetColumnName(EnumColumns.Discount3)).Append("]= @Discount3,[").Append(GetColumnName(EnumColumns.Shift)).Append("]= @Shift,[").Append(GetColumnName(EnumColumns.Cc)).Append("]= @Cc,[").Append(GetColumnName(EnumColumns.Coin)).Append("]= @Coin,[").Append(GetColumnName(EnumColumns.Coinrate)).Append("]= @Coinrate,[").Append(GetColumnName(EnumColumns.Activity)).Append("]= @Activity,[").Append(GetColumnName(EnumColumns.Visatype)).Append("]= @Visatype,[").Append(GetColumnName(EnumColumns.Visano)).Append("]= @Visano,[").Append(GetColumnName(EnumColumns.Visacustomername)).Append("]= @Visacustomername,[").Append(GetColumnName(EnumColumns.Visacommission)).Append("]= @Visacommission,[").Append(GetColumnName(EnumColumns.InventorySideCode)).Append("]= @InventorySideCode,[").Append(GetColumnName(EnumColumns.Vehicle)).Append("]= @Vehicle,[").Append(GetColumnName(EnumColumns.VisaPayment)).Append("]= @VisaPayment where Serial=@Serial")
        End If
        Using Cmd As New SqlCommand(sql.ToString(), Conx)
            sql = Nothing
            Cmd.CommandType = CommandType.Text
            With Cmd.Parameters
                ' Both statements get the same parameter set. The INSERT ignores @Serial, and only
                ' the INSERT assigns @newcode, so one block of parameters serves both branches.
                .AddWithValue("@" & GetColumnName(EnumColumns.Serial), Serial)
                .AddWithValue("@" & GetColumnName(EnumColumns.Movedate), Movedate)
                .AddWithValue("@" & GetColumnName(EnumColumns.Code), Code)
                .AddWithValue("@" & GetColumnName(EnumColumns.Doctype), Doctype)
                .AddWithValue("@" & GetColumnName(EnumColumns.Store), Store)
                .AddWithValue("@" & GetColumnName(EnumColumns.Sidecode), Sidecode)
                .AddWithValue("@" & GetColumnName(EnumColumns.Amount), Amount)
                .AddWithValue("@" & GetColumnName(EnumColumns.Salestaxes), Salestaxes)
                .AddWithValue("@" & GetColumnName(EnumColumns.Discount), Discount)
                .AddWithValue("@" & GetColumnName(EnumColumns.Additions), Additions)
                .AddWithValue("@" & GetColumnName(EnumColumns.Remarks), Remarks)
                .AddWithValue("@" & GetColumnName(EnumColumns.Scode), Scode)
                .AddWithValue("@" & GetColumnName(EnumColumns.Movetext), Movetext)
                .AddWithValue("@" & GetColumnName(EnumColumns.Basedocument), Basedocument)
                .AddWithValue("@" & GetColumnName(EnumColumns.Salesman), Salesman)
                .AddWithValue("@" & GetColumnName(EnumColumns.Hasmovement), Hasmovement)
                .AddWithValue("@" & GetColumnName(EnumColumns.Pos), Pos)
                .AddWithValue("@" & GetColumnName(EnumColumns.Servernow), Servernow)
                .AddWithValue("@" & GetColumnName(EnumColumns.Safemove), Safemove)
                .AddWithValue("@" & GetColumnName(EnumColumns.Discount1), Discount1)
                .AddWithValue("@" & GetColumnName(EnumColumns.Discount2), Discount2)
                .AddWithValue("@" & GetColumnName(EnumColumns.Duedate), Duedate)
                .AddWithValue("@" & GetColumnName(EnumColumns.Docclass), Docclass)
                .AddWithValue("@" & GetColumnName(EnumColumns.Discount3), Discount3)
                .AddWithValue("@" & GetColumnName(EnumColumns.Shift), Shift)
                .AddWithValue("@" & GetColumnName(EnumColumns.Cc), Cc)
                .AddWithValue("@" & GetColumnName(EnumColumns.Coin), Coin)
                .AddWithValue("@" & GetColumnName(EnumColumns.Coinrate), Coinrate)
                .AddWithValue("@" & GetColumnName(EnumColumns.Activity), Activity)
                .AddWithValue("@" & GetColumnName(EnumColumns.Visatype), Visatype)
                .AddWithValue("@" & GetColumnName(EnumColumns.Visano), Visano)
                .AddWithValue("@" & GetColumnName(EnumColumns.Visacustomername), Visacustomername)
                .AddWithValue("@" & GetColumnName(EnumColumns.Visacommission), Visacommission)
                .AddWithValue("@" & GetColumnName(EnumColumns.InventorySideCode), InventorySideCode)
                .AddWithValue("@" & GetColumnName(EnumColumns.Vehicle), Vehicle)
                .AddWithValue("@" & GetColumnName(EnumColumns.VisaPayment), VisaPayment)
                ' Declared as Output so its value can be read after ExecuteNonQuery; for an UPDATE
                ' it stays unset and is not read.
                .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output
            End With

            ' Enlisting is required because SqlClient refuses to run a command on a connection
            ' with a pending local transaction unless the command carries that transaction.
            If IsTrans Then
                Cmd.Transaction = DBTrans
            End If
            Try
                If Not IsTrans Then
                    Conx.Open()
                End If
                Cmd.ExecuteNonQuery()
                If Serial = 0 Then
                    ' CInt of the output value; a DBNull there would throw and be reported by the
                    ' general catch below as Error_ with code 0.
                    Serial = CInt(Cmd.Parameters("@newcode").Value)
                End If
                If Not IsTrans Then
                    Conx.Close()
                End If
                ' On success, the result carries the row's Serial: the argument for an update, the
                ' new identity for an insert.
                Res.Finish(Serial, Result.Success, "")
            Catch ex As SqlException
                LogError(ex, " ::Documents.SaveData")
                ' 2601 is SQL Server's error for a duplicate key in a unique index. It is reported
                ' as SavedBefore with code 0, separately from other errors, so callers can tell a
                ' repeated row apart.
                If ex.Number = 2601 Then
                    Res.Finish(0, Result.SavedBefore, "")
                Else
                    Res.Finish(0, Result.Error_, "")
                End If
            Catch ex As Exception
                ' Any non-SQL failure, such as the CInt above, also becomes Error_ with code 0
                ' instead of being thrown.
                LogError(ex, " ::Documents.SaveData")
                Res.Finish(0, Result.Error_, "")
            Finally
                ' Only a connection created here is disposed; a transaction's connection stays
                ' open for the caller's later steps.
                If Not IsTrans Then
                    Conx.Dispose()
                End If
            End Try
        End Using

        Return Res
    End Function

    ''' <summary>
    ''' Deletes the row with the given Serial. Outside a transaction it returns Success or Error_.
    ''' Inside one, a failure is logged and then thrown as a new Exception with no message or inner
    ''' exception, so the detail is only in the log; DeleteSomeItems and UpdateDataTable rely on
    ''' that throw to roll back. A Serial with no row still gives Success, since the affected-row
    ''' count is not read.
    ''' </summary>
    Public Function DeleteItem(ByVal Serial As Integer, Optional ByRef DBTrans As SqlTransaction = Nothing) As EnumDeleteDocument
        ' Nothing is the zero value, Error_; every path below either sets Res or throws.
        Dim Res As EnumDeleteDocument = Nothing
        Dim Conx As SqlConnection = Nothing
        Dim IsTrans As Boolean = False
        If IsNothing(DBTrans) Then
            Conx = New SqlConnection(ConStr)
        Else
            Conx = DBTrans.Connection
            IsTrans = True
        End If
        ' The DELETE names Serial literally rather than through GetColumnName, with the value
        ' passed as @Serial.
        Using Cmd As New SqlCommand("DELETE FROM Documents WHERE Serial=@Serial", Conx)
            Cmd.CommandType = CommandType.Text
            With Cmd.Parameters
                .AddWithValue("@Serial", Serial)
            End With
            Try
                ' Enlisting and opening are exclusive, since a caller's transaction implies that
                ' its connection is already open.
                If IsTrans Then
                    Cmd.Transaction = DBTrans
                Else
                    Conx.Open()
                End If
                Cmd.ExecuteNonQuery()
                If Not IsTrans Then
                    Conx.Close()
                End If
                ' Reached as soon as ExecuteNonQuery returns, however many rows it removed.
                Res = EnumDeleteDocument.Success
            Catch ex As Exception
                LogError(ex, " ::Documents.DeleteItem")
                If IsTrans Then
                    Throw New Exception
                Else
                    ' Outside a transaction, the failure is returned as a value and nothing is
                    ' thrown.
                    Res = EnumDeleteDocument.Error_
                End If
            Finally
                If Not IsTrans Then
                    Conx.Dispose()
                End If
            End Try
        End Using

        Return Res
    End Function

    ''' <summary>
    ''' Deletes every Serial in the list as one unit. Without a transaction, it opens a connection
    ''' and begins its own transaction, commits if all deletes succeed, and rolls back and returns
    ''' False if any fails. With a caller's transaction it only enlists, and a failure is logged and
    ''' thrown so the caller can roll back all of its work. An empty list commits an empty
    ''' transaction and returns True; a Nothing list fails in the loop and is handled like any other
    ''' failure.
    ''' </summary>
    Public Function DeleteSomeItems(ByVal Serials As List(Of Integer), Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean
        Dim Res As Boolean = False

        Dim Conx As SqlConnection = Nothing
        Dim IsTrans As Boolean = False
        If IsNothing(DBTrans) Then
            Conx = New SqlConnection(ConStr)
        Else
            Conx = DBTrans.Connection
            IsTrans = True
        End If

        Try
            If Not IsTrans Then
                Conx.Open()
                ' DBTrans is ByRef, so a caller who passed a variable holding Nothing holds this new
                ' transaction during the call. It is set back to Nothing once committed or rolled
                ' back.
                DBTrans = Conx.BeginTransaction
            End If

            ' Passing DBTrans makes each DeleteItem run in transaction mode, where it either
            ' returns Success or throws; either way a failed delete reaches the catch below.
            For Each Serial As Integer In Serials
                If DeleteItem(Serial, DBTrans) <> EnumDeleteDocument.Success Then Throw New Exception
            Next

            If Not IsTrans Then
                ' The commit happens once, after all deletes, so a failure partway through leaves
                ' none of them applied.
                DBTrans.Commit()
                DBTrans = Nothing
                Conx.Close()
            End If

            Res = True
        Catch ex As Exception
            LogError(ex, " ::Documents.DeleteSomeItems")
            Res = False
            If IsTrans Then
                ' The caller's transaction is neither committed nor rolled back here; the thrown
                ' Exception leaves that to its owner.
                Throw New Exception
            Else
                ' DBTrans is Nothing here only when Open failed before BeginTransaction, in which
                ' case there is nothing to roll back.
                If Not IsNothing(DBTrans) Then DBTrans.Rollback()
                DBTrans = Nothing
                Conx.Dispose()
            End If
        End Try

        Return Res
    End Function

    ''' <summary>
    ''' Deletes every row matching the filters. It first selects their Serials with GetDataTable,
    ''' then hands the list to the list overload, both under the same DBTrans. Because GetDataTable
    ''' adds Serial&lt;&gt;0 to every query, a row with Serial 0 is never deleted here. No matching
    ''' rows gives an empty list, which the list overload treats as success.
    ''' </summary>
    Public Function DeleteSomeItems(ByVal Filters As List(Of Criteria), Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean
        Dim Res As Boolean = False

        'Get the Serials ids first that are to be deleted, then call DeleteSomeItem(List)
        '1. Get list of Columns (We must get the Serial column, so add it to the List of Columns to be fetched)
        Dim Columns As New List(Of EnumColumns)
        ' Only Serial is fetched. With RowNumber Nothing, the query is a plain select with no
        ' paging and no top.
        Columns.Add(EnumColumns.Serial)

        Dim Serials As New List(Of Integer)
        '2. Call Get Datatable 
        Dim Ds As DataSet = GetDataTable(Columns, Filters, Nothing, , , , , DBTrans)
        ' A failed query outside a transaction comes back as a DataSet with no tables, which is
        ' reported as False before any delete is tried; inside a transaction, GetDataTable throws
        ' instead.
        If Ds.Tables.Count = 0 Then Return False
        For Each row As DataRow In Ds.Tables(0).Rows
            '3. Fetch the Serials
            Serials.Add(CInt(row.Item(GetColumnName(EnumColumns.Serial))))
        Next

        '4. Call DeleteSomeItems(List)
        If DeleteSomeItems(Serials, DBTrans) Then
            ' Only a True from the list overload gives True. With a caller's transaction, a
            ' failure there throws rather than returning False.
            Res = True
        End If

        Return Res
    End Function

    ''' <summary>
    ''' Builds and runs one SELECT over Documents. Cols are selected in order, Filters follow the
    ''' fixed condition Serial&lt;&gt;0, and grouping and sorting come after. When RowNumber is
    ''' enabled, the query becomes a CTE numbered by the sort order: table d0 holds the rows
    ''' numbered FromValue to ToValue and table d1 the total row count. Otherwise there is one
    ''' table, d0. Failures outside a transaction are logged and give a DataSet that may have no
    ''' tables.
    ''' </summary>
    Public Function GetDataTable(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), Optional ByVal RowNumber As RangeInfo = Nothing, Optional ByVal ResultsCount As Integer = 0, Optional ByVal SortColumns As List(Of SortColumn) = Nothing, Optional ByVal RandomResults As Boolean = False, Optional ByVal GroupBy As List(Of EnumColumns) = Nothing, Optional ByRef DBTrans As SqlTransaction = Nothing) As DataSet
        Dim sql As New StringBuilder
        Dim PList As New List(Of SqlParameter)
        Dim showrownumbers As Boolean = False
        ' Paging is on only for a non-Nothing RowNumber whose Enable is True; otherwise RowNumber
        ' is ignored.
        If Not IsNothing(RowNumber) AndAlso RowNumber.Enable Then showrownumbers = True

        With sql
            If showrownumbers Then
                ' In paging mode, top is not placed inside the CTE but on the outer select below,
                ' so the numbering covers all matching rows.
                .Append("with tbl as (select ")
            Else
                .Append("select ")
                ' Example: ResultsCount 10 with columns Serial and Amount gives "select  top 10
                ' Serial,Amount," before the trailing comma is removed.
                If ResultsCount > 0 Then .Append(" top ").Append(ResultsCount).Append(" ")
            End If

            'Columns
            For Each Col As EnumColumns In Cols
                ' Each column is followed by a comma. In paging mode that comma separates the last
                ' column from Row_number(); otherwise it is removed below. Column names are
                ' written without brackets here, unlike in the sort clause.
                .Append(GetColumnName(Col)).Append(",")
            Next

            'RowNumber
            If showrownumbers Then
                ' The numbering order must exist even without sort columns, because ROW_NUMBER
                ' requires an ORDER BY inside OVER.
                .Append("Row_number() over ( order by ")
                Dim haveOrderBy As Boolean = True
                If Not IsNothing(SortColumns) Then
                    If SortColumns.Count > 0 Then
                        ' GetSortQuery returns text beginning " order by "; cutting that prefix
                        ' leaves just the key list, such as "[Amount] desc,[Serial]", for the OVER
                        ' clause. If RandomResults is also set, ",newid()" comes along and the
                        ' numbering becomes random within ties.
                        .Append(GetSortQuery(SortColumns, RandomResults).Substring(" order by ".Length))
                    Else : haveOrderBy = False
                    End If
                Else : haveOrderBy = False
                End If
                ' With no sort columns the rows are numbered by serial, found by name among the
                ' EnumColumns members, unless a group by leaves serial out.
                If haveOrderBy = False Then
                    ' Every EnumColumns name is scanned, and Serial is among them, so the outcome
                    ' depends only on GroupBy: serial is used unless GroupBy is non-empty and
                    ' lacks it.
                    Dim KeysList() As String = System.Enum.GetNames(GetType(EnumColumns))
                    Dim x As Integer
                    For x = 0 To KeysList.Length - 1
                        ' Serial must appear in a non-empty GroupBy because SQL Server rejects
                        ' ordering a grouped query by a column that is neither grouped nor
                        ' aggregated.
                        If KeysList(x).ToLower = "serial" AndAlso (IsNothing(GroupBy) OrElse GroupBy.Count = 0 OrElse GroupBy.Contains(EnumColumns.Serial)) Then
                            .Append("serial")
                            haveOrderBy = True
                            Exit For
                        End If
                    Next
                    ' Falls back to the first selected column, so Cols must hold at least one
                    ' entry; otherwise Cols(0) throws before any query runs, and that exception is
                    ' not caught here.
                    If haveOrderBy = False Then .Append(GetColumnName(Cols(0)))
                End If
                ' The numbering column is named RowNumber, which the outer query filters and sorts
                ' on.
                .Append(") as 'RowNumber'")
            Else
                ' Drops the comma left after the last column. With Cols empty, it removes the
                ' space after select instead, giving a statement that fails in Fill.
                .Remove(.Length - 1, 1)
            End If

            'From Table
            .Append(" From [documents] where ").Append(GetColumnName(EnumColumns.Serial)).Append("<>0 ")

            'Filters
            .Append(Getfilters(Filters, PList))

            'Group By
            If Not IsNothing(GroupBy) AndAlso GroupBy.Count > 0 Then
                ' Group columns are written unbracketed and joined by commas. Every selected
                ' column must then also be grouped, or the statement fails in Fill.
                .Append(" Group by ")
                For Each Col As EnumColumns In GroupBy
                    .Append(GetColumnName(Col)).Append(",")
                Next
                ' Removes the comma after the last group column.
                .Remove(.Length - 1, 1)
            End If

            ' Without paging, the sort clause goes on the main query. With paging, it was already
            ' used inside Row_number(), and the outer query orders by RowNumber instead.
            If Not showrownumbers Then
                'Order By
                .Append(GetSortQuery(SortColumns, RandomResults))
            Else
                ' Closes the CTE. The text up to here, ")select " included, is kept as CountSQL so
                ' that the count query can reuse the same CTE.
                .Append(")select ")

                ' The copy is taken before top, the outer column list and the page filter are
                ' appended, so the count covers every matching row, not one page. Example: 95
                ' matches with page 11 to 20 give 10 rows in d0 and 95 in d1.
                Dim CountSQL As String = .ToString
                ' In paging mode ResultsCount caps the page further: top 5 of rows 11 to 20
                ' returns rows 11 to 15, since the outer query is ordered by RowNumber.
                If ResultsCount > 0 Then .Append(" top ").Append(ResultsCount)
                .Append(" * from tbl")

                'rownumbers
                If RowNumber.Enable Then
                    ' The bounds pass through CInt and are written as literals. between is
                    ' inclusive, so 11 and 20 gives ten rows.
                    .Append(" where RowNumber between ").Append(CInt(RowNumber.FromValue)).Append(" and ").Append(CInt(RowNumber.ToValue))
                End If


                ' After this, a second statement follows the ";", repeating the CTE and selecting
                ' count(*) as RowsCount.
                .Append(" order by RowNumber")
                'Count
                .Append(";").Append(CountSQL).Append(" count(*) as RowsCount from tbl")

                CountSQL = Nothing
            End If
        End With

        ' The DataSet is named "D"; Fill adds one table per result set, and the tables are renamed
        ' d0, d1 below.
        Dim Res As New DataSet("D")

        Dim Conx As SqlConnection = Nothing
        ' Without a transaction, the connection is left closed, because SqlDataAdapter.Fill opens
        ' a closed connection itself and closes it afterwards. With a transaction, the caller's
        ' open connection is used as it is.
        If IsNothing(DBTrans) Then
            Conx = New SqlConnection(ConStr)
        Else
            Conx = DBTrans.Connection
        End If

        Using Cmd As New SqlCommand(sql.ToString, Conx)
            sql = Nothing
            ' The parameters collected by Getfilters, named @fv0, @fv1 and so on, are moved onto
            ' the command that carries the text they appear in.
            If PList.Count > 0 Then
                For Each p As SqlParameter In PList
                    Cmd.Parameters.Add(p)
                Next
                PList.Clear()
            End If
            PList = Nothing
            If Not IsNothing(DBTrans) Then
                Cmd.Transaction = DBTrans
            End If

            Using da As New SqlDataAdapter(Cmd)
                Try
                    da.Fill(Res)
                    ' Tables are renamed by position, so d0 is the first result set and, in paging
                    ' mode, d1 is the count.
                    For g As Integer = 0 To Res.Tables.Count - 1
                        Res.Tables(g).TableName = "d" & CStr(g)
                    Next
                Catch ex As Exception
                    LogError(ex, " ::Documents.GetDataTable")
                    ' Inside a transaction, the failure is rethrown with the full text of the
                    ' original as its message, so the caller can roll back. Outside one, the
                    ' partial or empty DataSet is returned.
                    If Not IsNothing(DBTrans) Then Throw New Exception(ex.ToString)
                End Try
            End Using
        End Using

        Return Res
    End Function

    ''' <summary>
    ''' Writes the pending changes of a DataTable back to Documents under one transaction. Added
    ''' rows become INSERTs over Columns, Modified rows become UPDATEs keyed by PrimaryColumn,
    ''' Deleted rows go through DeleteItem, and other rows are skipped. The table needs a column for
    ''' each entry in Columns, for PrimaryColumn and for Serial. Returns True when every row is
    ''' written; on failure it rolls back and returns False when the transaction is its own, and
    ''' throws when it belongs to the caller.
    ''' </summary>
    Public Function UpdateDataTable(ByRef Tablex As DataTable, ByVal Columns As List(Of EnumColumns), ByVal PrimaryColumn As EnumColumns, Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean
        ' Example with Columns Amount and Remarks and PrimaryColumn Serial: the insert becomes
        ' Insert Into Documents ([Amount],[Remarks]) values (@Amount,@Remarks); set
        ' @newcode=@@identity, and the update becomes Update Documents set
        ' Amount=@Amount,Remarks=@Remarks where Serial=@Serial.
        Dim sql As New StringBuilder("Insert Into Documents (")
        Dim sqlP As New StringBuilder

        Dim sqlup As New StringBuilder("Update Documents set ")
        ' One pass builds three pieces together: the bracketed insert column list, the matching
        ' @name value list, and the unbracketed SET list.
        For Each Col As EnumColumns In Columns
            sql.Append("[").Append(GetColumnName(Col)).Append("]").Append(",")
            If sqlP.Length <> 0 Then sqlP.Append(",")
            sqlP.Append("@").Append(GetColumnName(Col))
            sqlup.Append(GetColumnName(Col)).Append("=@").Append(GetColumnName(Col)).Append(",")
        Next
        ' Removes the last comma from the insert column list. sqlP needs no trim because it adds
        ' commas only between names.
        sql.Remove(sql.Length - 1, 1)
        sql.Append(") values (").Append(sqlP.ToString).Append("); set @newcode=@@identity")
        sqlP = Nothing
        sqlup.Remove(sqlup.Length - 1, 1)
        ' The key parameter is named after its column, so for a Modified row its value is read
        ' from the row's own PrimaryColumn field.
        sqlup.Append(" where ").Append(GetColumnName(PrimaryColumn)).Append("=@").Append(GetColumnName(PrimaryColumn))

        Dim Conx As SqlConnection = Nothing
        Dim IsTrans As Boolean = False
        If IsNothing(DBTrans) Then
            Conx = New SqlConnection(ConStr)
        Else
            Conx = DBTrans.Connection
            IsTrans = True
        End If
        ' One command serves every row; its text and parameters are reset for each row below.
        Using cmd As New SqlCommand("", Conx)
            Try
                If Not IsTrans Then
                    Conx.Open()
                    ' As in DeleteSomeItems, the transaction created here is held in the ByRef
                    ' DBTrans during the call and set back to Nothing once finished.
                    DBTrans = Conx.BeginTransaction
                End If
                ' Set once for all rows; on the own-transaction path, this is the transaction just
                ' begun.
                cmd.Transaction = DBTrans

                ' Rows are sent in table order, so a failing row stops the rest and, on the
                ' own-transaction path, the rollback below also undoes the rows already sent.
                For Each dr As DataRow In Tablex.Rows
                    Select Case dr.RowState
                        Case DataRowState.Added, DataRowState.Modified
                            If dr.RowState = DataRowState.Added Then
                                cmd.CommandText = sql.ToString
                            Else : cmd.CommandText = sqlup.ToString
                            End If
                            With cmd.Parameters
                                ' Clearing drops the previous row's parameters, including the
                                ' @newcode output and the key parameter, so each row gets exactly
                                ' the set its statement names.
                                .Clear()
                                For Each Col As EnumColumns In Columns
                                    .AddWithValue("@" & GetColumnName(Col), dr.Item(GetColumnName(Col)))
                                Next
                                If dr.RowState = DataRowState.Added Then
                                    ' Only inserts get the output parameter; updates get the key
                                    ' parameter added last instead.
                                    .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output
                                Else
                                    .AddWithValue("@" & GetColumnName(PrimaryColumn), dr.Item(GetColumnName(PrimaryColumn)))
                                End If
                            End With

                            cmd.ExecuteNonQuery()
                            If dr.RowState = DataRowState.Added Then
                                ' The identity is written into the row's Serial column, whichever
                                ' column PrimaryColumn names, so the DataTable holds the new
                                ' Serial after the call. AcceptChanges is not called here, so row
                                ' states stay as they were.
                                dr.Item(GetColumnName(EnumColumns.Serial)) = cmd.Parameters.Item("@newcode").Value
                            End If
                        Case DataRowState.Deleted
                            ' A deleted row's current values can no longer be read, so its Serial
                            ' comes from the Original version. DBTrans is set by now, so
                            ' DeleteItem runs in transaction mode and throws on failure into the
                            ' catch below; its return value is therefore not needed.
                            DeleteItem(CInt(dr.Item(GetColumnName(EnumColumns.Serial), DataRowVersion.Original)), DBTrans)
                    End Select
                Next

                ' Commits only a transaction begun here. With a caller's transaction nothing is
                ' committed, and the connection stays open.
                If Not IsTrans Then
                    DBTrans.Commit()
                    DBTrans = Nothing
                    Conx.Close()
                End If
                Return True
            Catch ex As Exception
                LogError(ex, " ::Documents.UpdateDataTable")
                ' The caller's transaction is left for its owner to roll back; the thrown
                ' Exception carries no detail, which is only in the log.
                If IsTrans Then
                    Throw New Exception
                Else
                    ' DBTrans is Nothing here only if Open failed before BeginTransaction.
                    If Not IsNothing(DBTrans) Then DBTrans.Rollback()
                    DBTrans = Nothing
                    Conx.Dispose()
                    Return False
                End If
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Runs GetDataTable with the same arguments, minus random order and transaction, and turns
    ''' each row of the first table into a documentInfo holding only the fields named in Cols; the
    ''' other fields keep their defaults. In paging mode, the count table is ignored. Any failure,
    ''' including a query that returned no table, is logged and gives Nothing rather than an empty
    ''' list.
    ''' </summary>
    Public Function GetListDataObj(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), Optional ByVal RowNumber As RangeInfo = Nothing, Optional ByVal ResultsCount As Integer = 0, Optional ByVal SortColumns As List(Of SortColumn) = Nothing, Optional ByVal GroupBy As List(Of EnumColumns) = Nothing) As List(Of documentInfo)
        Dim Res As New List(Of documentInfo)
        Try
            ' Tables(0) throws when the query failed and the DataSet is empty; the catch turns
            ' that into a Nothing result.
            For Each dr As DataRow In GetDataTable(Cols, Filters, RowNumber, ResultsCount, SortColumns, , GroupBy).Tables(0).Rows
                ' This local variable shadows the DataObj field, so building the list never
                ' touches the cache the indexed properties use.
                Dim DataObj As New documentInfo
                ' Each requested column is copied into its field with the same IsDBNull test and
                ' conversion that LoadItem uses.
                For Each Col As EnumColumns In Cols
                    Select Case Col
                        Case EnumColumns.Movedate
                            If Not IsDBNull(dr.Item(GetColumnName(Col))) Then DataObj.Movedate = CInt(dr.Item(GetColumnName(Col)))
                        Case EnumColumns.Serial
                            If Not IsDBNull(dr.Item(GetColumnName(Col))) Then DataObj.Serial = CInt(dr.Item(GetColumnName(Col)))
                        Case EnumColumns.Code
                            If Not IsDBNull(dr.Item(GetColumnName(Col))) Then DataObj.Code = CInt(dr.Item(GetColumnName(Col)))
                        Case EnumColumns.Doctype
                            If Not IsDBNull(dr.Item(GetColumnName(Col))) Then DataObj.Doctype = CInt(dr.Item(GetColumnName(Col)))
                        Case EnumColumns.Store
                            If Not IsDBNull(dr.Item(GetColumnName(Col))) Then DataObj.Store = CInt(dr.Item(GetColumnName(Col)))
                        Case EnumColumns.Sidecode
                            If Not IsDBNull(dr.Item(GetColumnName(Col))) Then DataObj.Sidecode = CInt(dr.Item(GetColumnName(Col)))
                        Case EnumColumns.Amount
                            If Not IsDBNull(dr.Item(GetColumnName(Col))) Then DataObj.Amount = CDec(dr.Item(GetColumnName(Col)))
                        Case EnumColumns.Salestaxes
                            If Not IsDBNull(dr.Item(GetColumnName(Col))) Then DataObj.Salestaxes = CDec(dr.Item(GetColumnName(Col)))
                        Case EnumColumns.Discount
                            If Not IsDBNull(dr.Item(GetColumnName(Col))) Then DataObj.Discount = CDec(dr.Item(GetColumnName(Col)))
                        Case EnumColumns.Additions
                            If Not IsDBNull(dr.Item(GetColumnName(Col))) Then DataObj.Additions = CDec(dr.Item(GetColumnName(Col)))
                        Case EnumColumns.Remarks
                            If Not IsDBNull(dr.Item(GetColumnName(Col))) Then DataObj.Remarks = CStr(dr.Item(GetColumnName(Col)))
                        Case EnumColumns.Scode
                            If Not IsDBNull(dr.Item(GetColumnName(Col))) Then DataObj.Scode = CInt(dr.Item(GetColumnName(Col)))
                        Case EnumColumns.Movetext
                            If Not IsDBNull(dr.Item(GetColumnName(Col))) Then DataObj.Movetext = CStr(dr.Item(GetColumnName(Col)))
                        Case EnumColumns.Basedocument
                            If Not IsDBNull(dr.Item(GetColumnName(Col))) Then DataObj.Basedocument = CInt(dr.Item(GetColumnName(Col)))
                        Case EnumColumns.Salesman
                            If Not IsDBNull(dr.Item(GetColumnName(Col))) Then DataObj.Salesman = CInt(dr.Item(GetColumnName(Col)))
                        Case EnumColumns.Hasmovement
                            If Not IsDBNull(dr.Item(GetColumnName(Col))) Then DataObj.Hasmovement = CInt(dr.Item(GetColumnName(Col)))
                        Case EnumColumns.Pos
                            If Not IsDBNull(dr.Item(GetColumnName(Col))) Then DataObj.Pos = CInt(dr.Item(GetColumnName(Col)))
                        Case EnumColumns.Servernow
                            If Not IsDBNull(dr.Item(GetColumnName(Col))) Then DataObj.Servernow = CDate(dr.Item(GetColumnName(Col)))
                        Case EnumColumns.Safemove
                            If Not IsDBNull(dr.Item(GetColumnName(Col))) Then DataObj.Safemove = CInt(dr.Item(GetColumnName(Col)))
                        Case EnumColumns.Discount1
                            If Not IsDBNull(dr.Item(GetColumnName(Col))) Then DataObj.Discount1 = CDec(dr.Item(GetColumnName(Col)))
                        Case EnumColumns.Discount2
                            If Not IsDBNull(dr.Item(GetColumnName(Col))) Then DataObj.Discount2 = CDec(dr.Item(GetColumnName(Col)))
                        Case EnumColumns.Duedate
                            If Not IsDBNull(dr.Item(GetColumnName(Col))) Then DataObj.Duedate = CInt(dr.Item(GetColumnName(Col)))
                        Case EnumColumns.Docclass
                            If Not IsDBNull(dr.Item(GetColumnName(Col))) Then DataObj.Docclass = CInt(dr.Item(GetColumnName(Col)))
                        Case EnumColumns.Discount3
                            If Not IsDBNull(dr.Item(GetColumnName(Col))) Then DataObj.Discount3 = CDec(dr.Item(GetColumnName(Col)))
                        Case EnumColumns.Shift
                            If Not IsDBNull(dr.Item(GetColumnName(Col))) Then DataObj.Shift = CInt(dr.Item(GetColumnName(Col)))
                        Case EnumColumns.Cc
                            If Not IsDBNull(dr.Item(GetColumnName(Col))) Then DataObj.Cc = CInt(dr.Item(GetColumnName(Col)))
                        Case EnumColumns.Coin
                            If Not IsDBNull(dr.Item(GetColumnName(Col))) Then DataObj.Coin = CInt(dr.Item(GetColumnName(Col)))
                        Case EnumColumns.Coinrate
                            If Not IsDBNull(dr.Item(GetColumnName(Col))) Then DataObj.Coinrate = CDec(dr.Item(GetColumnName(Col)))
                        Case EnumColumns.Activity
                            If Not IsDBNull(dr.Item(GetColumnName(Col))) Then DataObj.Activity = CInt(dr.Item(GetColumnName(Col)))
                        Case EnumColumns.Visatype
                            If Not IsDBNull(dr.Item(GetColumnName(Col))) Then DataObj.Visatype = CInt(dr.Item(GetColumnName(Col)))
                        Case EnumColumns.Visano
                            If Not IsDBNull(dr.Item(GetColumnName(Col))) Then DataObj.Visano = CStr(dr.Item(GetColumnName(Col)))
                        Case EnumColumns.Visacustomername
                            If Not IsDBNull(dr.Item(GetColumnName(Col))) Then DataObj.Visacustomername = CStr(dr.Item(GetColumnName(Col)))
                        Case EnumColumns.Visacommission
                            If Not IsDBNull(dr.Item(GetColumnName(Col))) Then DataObj.Visacommission = CDec(dr.Item(GetColumnName(Col)))
                        Case EnumColumns.InventorySideCode
                            If Not IsDBNull(dr.Item(GetColumnName(Col))) Then DataObj.InventorySideCode = CInt(dr.Item(GetColumnName(Col)))
                        Case EnumColumns.Vehicle
                            If Not IsDBNull(dr.Item(GetColumnName(Col))) Then DataObj.Vehicle = CInt(dr.Item(GetColumnName(Col)))
                        Case EnumColumns.VisaPayment
                            If Not IsDBNull(dr.Item(GetColumnName(Col))) Then DataObj.VisaPayment = CDec(dr.Item(GetColumnName(Col)))
                    End Select
                Next
                ' Every returned row produces one object, so the list follows d0 row for row, in
                ' the query's order.
                Res.Add(DataObj)
            Next
        Catch ex As Exception
            LogError(ex, " :: Documents.GetListDataObj")
            ' Callers must tell Nothing (failure) apart from an empty list (no matches).
            Res = Nothing
        End Try
        Return Res
    End Function

    ''' <summary>
    ''' Builds a documentInfo from the arguments alone, with no database access and no change to the
    ''' cache. The parameter order starts Movedate, Serial, while SaveData starts Serial, Movedate,
    ''' so positional calls to the two cannot be swapped.
    ''' </summary>
    Public Function GetObject(ByVal Movedate As Integer, ByVal Serial As Integer, ByVal Code As Integer, ByVal Doctype As Integer, ByVal Store As Integer, ByVal Sidecode As Integer, ByVal Amount As Decimal, ByVal Salestaxes As Decimal, ByVal Discount As Decimal, ByVal Additions As Decimal, ByVal Remarks As String, ByVal Scode As Integer, ByVal Movetext As String, ByVal Basedocument As Integer, ByVal Salesman As Integer, ByVal Hasmovement As Integer, ByVal Pos As Integer, ByVal Servernow As Date, ByVal Safemove As Integer, ByVal Discount1 As Decimal, ByVal Discount2 As Decimal, ByVal Duedate As Integer, ByVal Docclass As Integer, ByVal Discount3 As Decimal, ByVal Shift As Integer, ByVal Cc As Integer, ByVal Coin As Integer, ByVal Coinrate As Decimal, ByVal Activity As Integer, ByVal Visatype As Integer, ByVal Visano As String, ByVal Visacustomername As String, ByVal Visacommission As Decimal, ByVal InventorySideCode As Integer, ByVal Vehicle As Integer, ByVal VisaPayment As Decimal) As documentInfo
        Dim ItemObj As New documentInfo
        With ItemObj
            .Movedate = Movedate
            .Serial = Serial
            .Code = Code
            .Doctype = Doctype
            .Store = Store
            .Sidecode = Sidecode
            .Amount = Amount
            .Salestaxes = Salestaxes
            .Discount = Discount
            .Additions = Additions
            .Remarks = Remarks
            .Scode = Scode
            .Movetext = Movetext
            .Basedocument = Basedocument
            .Salesman = Salesman
            .Hasmovement = Hasmovement
            .Pos = Pos
            .Servernow = Servernow
            .Safemove = Safemove
            .Discount1 = Discount1
            .Discount2 = Discount2
            .Duedate = Duedate
            .Docclass = Docclass
            .Discount3 = Discount3
            .Shift = Shift
            .Cc = Cc
            .Coin = Coin
            .Coinrate = Coinrate
            .Activity = Activity
            .Visatype = Visatype
            .Visano = Visano
            .Visacustomername = Visacustomername
            .Visacommission = Visacommission
            .InventorySideCode = InventorySideCode
            .Vehicle = Vehicle
            .VisaPayment = VisaPayment
        End With

        Return ItemObj
    End Function

    ''' <summary>
    ''' Default property: on an instance, dao(serial) reads or writes Movedate. Every indexed
    ''' property takes the same arguments. UpdateDB issues a one-column UPDATE for that Serial,
    ''' and UpdateInternalObj mirrors the value into the cache if it holds that Serial. DBTrans runs the update on the
    ''' transaction's connection, which is then neither opened, closed nor disposed here.
    ''' </summary>
    Default Public Property Movedate(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            ' This returns the cached Movedate only when DataObj belongs to Serial. Otherwise
            ' the database is read. Every other indexed property follows the same rule.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Movedate

            ' LoadItem runs with its default UpdateInternalObj True, so reading another Serial
            ' also replaces the cache. CheckLoaded receives the loaded object, possibly Nothing,
            ' together with the requested Serial.
            Return CheckLoaded(LoadItem(Serial), Serial).Movedate
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim sql As New StringBuilder("Update Documents set ")
                Dim ColName As String = GetColumnName(EnumColumns.Movedate)
                ' Example for Serial 42: Update Documents set [Movedate]=@Movedate where
                ' Serial=42. Serial is an Integer, so it is written as plain digits; only the new
                ' value travels as a parameter.
                sql.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Conx As SqlConnection = Nothing
                Dim IsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Conx = New SqlConnection(ConStr)
                Else
                    Conx = DBTrans.Connection
                    IsTrans = True
                End If
                Using Cmd As New SqlCommand(sql.ToString, Conx)
                    sql = Nothing
                    ' The parameter name is built from the same column name as the text above, so
                    ' the two match.
                    Cmd.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If IsTrans Then
                            Cmd.Transaction = DBTrans
                        Else
                            Conx.Open()
                        End If

                        ' An UPDATE that matches no row, such as one for a deleted Serial,
                        ' completes without error, and the setter goes on to the cache step.
                        Cmd.ExecuteNonQuery()

                        If Not IsTrans Then
                            Conx.Close()
                        End If
                    Catch ex As Exception
                        If IsTrans Then
                            ' Inside the caller's transaction the failure is rethrown in a
                            ' new Exception that carries it, and is not logged here. The
                            ' caller can roll back.
                            Throw New Exception(ex.Message, ex)
                        Else
                            ' Outside a transaction a failed update is logged and then thrown
                            ' the same way, so the cache below is not set to the new value.
                            LogError(ex, " ::Documents.Movedate")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not IsTrans Then
                            Conx.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                ' The value is mirrored only into a cache that already holds Serial; otherwise
                ' the cache is left as it is and the next read loads the row.
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Movedate = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Integer column, read from the cache or through LoadItem's CInt. Example: with the cache
    ''' holding Serial 7, Code(7) returns DataObj.Code without a query, while Code(8) loads row 8
    ''' and makes it the cache.
    ''' </summary>
    Public Property Code(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Code

            Return CheckLoaded(LoadItem(Serial), Serial).Code
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim sql As New StringBuilder("Update Documents set ")
                Dim ColName As String = GetColumnName(EnumColumns.Code)
                sql.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Conx As SqlConnection = Nothing
                Dim IsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Conx = New SqlConnection(ConStr)
                Else
                    Conx = DBTrans.Connection
                    IsTrans = True
                End If
                Using Cmd As New SqlCommand(sql.ToString, Conx)
                    sql = Nothing
                    Cmd.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If IsTrans Then
                            Cmd.Transaction = DBTrans
                        Else
                            Conx.Open()
                        End If

                        Cmd.ExecuteNonQuery()

                        If Not IsTrans Then
                            Conx.Close()
                        End If
                    Catch ex As Exception
                        If IsTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Documents.Code")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not IsTrans Then
                            Conx.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Code = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Only one row is cached, so reads that alternate between Serials each cost a query:
    ''' Doctype(5), Doctype(6), Doctype(5) loads three times.
    ''' </summary>
    Public Property Doctype(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Doctype

            Return CheckLoaded(LoadItem(Serial), Serial).Doctype
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim sql As New StringBuilder("Update Documents set ")
                Dim ColName As String = GetColumnName(EnumColumns.Doctype)
                sql.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Conx As SqlConnection = Nothing
                Dim IsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Conx = New SqlConnection(ConStr)
                Else
                    Conx = DBTrans.Connection
                    IsTrans = True
                End If
                Using Cmd As New SqlCommand(sql.ToString, Conx)
                    sql = Nothing
                    Cmd.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If IsTrans Then
                            Cmd.Transaction = DBTrans
                        Else
                            Conx.Open()
                        End If

                        Cmd.ExecuteNonQuery()

                        If Not IsTrans Then
                            Conx.Close()
                        End If
                    Catch ex As Exception
                        If IsTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Documents.Doctype")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not IsTrans Then
                            Conx.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Doctype = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Store(42, False) = 3 skips the database and changes only the cached Store, and only if the
    ''' cache holds 42; if it holds another Serial, that assignment has no effect at all.
    ''' </summary>
    Public Property Store(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Store

            Return CheckLoaded(LoadItem(Serial), Serial).Store
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim sql As New StringBuilder("Update Documents set ")
                Dim ColName As String = GetColumnName(EnumColumns.Store)
                sql.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Conx As SqlConnection = Nothing
                Dim IsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Conx = New SqlConnection(ConStr)
                Else
                    Conx = DBTrans.Connection
                    IsTrans = True
                End If
                Using Cmd As New SqlCommand(sql.ToString, Conx)
                    sql = Nothing
                    Cmd.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If IsTrans Then
                            Cmd.Transaction = DBTrans
                        Else
                            Conx.Open()
                        End If

                        Cmd.ExecuteNonQuery()

                        If Not IsTrans Then
                            Conx.Close()
                        End If
                    Catch ex As Exception
                        If IsTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Documents.Store")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not IsTrans Then
                            Conx.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Store = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Sidecode and InventorySideCode are separate columns with separate properties; setting one
    ''' never touches the other, in the database or in the cache.
    ''' </summary>
    Public Property Sidecode(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Sidecode

            Return CheckLoaded(LoadItem(Serial), Serial).Sidecode
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim sql As New StringBuilder("Update Documents set ")
                Dim ColName As String = GetColumnName(EnumColumns.Sidecode)
                ' For Serial 7 and value 12, the text becomes Update Documents set
                ' [Sidecode]=@Sidecode where Serial=7, with @Sidecode carrying 12.
                sql.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Conx As SqlConnection = Nothing
                Dim IsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Conx = New SqlConnection(ConStr)
                Else
                    Conx = DBTrans.Connection
                    IsTrans = True
                End If
                Using Cmd As New SqlCommand(sql.ToString, Conx)
                    sql = Nothing
                    Cmd.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If IsTrans Then
                            Cmd.Transaction = DBTrans
                        Else
                            Conx.Open()
                        End If

                        Cmd.ExecuteNonQuery()

                        If Not IsTrans Then
                            Conx.Close()
                        End If
                    Catch ex As Exception
                        If IsTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Documents.Sidecode")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not IsTrans Then
                            Conx.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Sidecode = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Decimal column read with CDec; AddWithValue infers a decimal SQL parameter from the Decimal
    ''' value assigned.
    ''' </summary>
    Public Property Amount(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Decimal
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Amount

            Return CheckLoaded(LoadItem(Serial), Serial).Amount
        End Get
        Set(ByVal value As Decimal)
            If UpdateDB Then
                Dim sql As New StringBuilder("Update Documents set ")
                Dim ColName As String = GetColumnName(EnumColumns.Amount)
                sql.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Conx As SqlConnection = Nothing
                Dim IsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Conx = New SqlConnection(ConStr)
                Else
                    Conx = DBTrans.Connection
                    IsTrans = True
                End If
                Using Cmd As New SqlCommand(sql.ToString, Conx)
                    sql = Nothing
                    Cmd.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If IsTrans Then
                            Cmd.Transaction = DBTrans
                        Else
                            Conx.Open()
                        End If

                        Cmd.ExecuteNonQuery()

                        If Not IsTrans Then
                            Conx.Close()
                        End If
                    Catch ex As Exception
                        If IsTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Documents.Amount")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not IsTrans Then
                            Conx.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Amount = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Inside a transaction, the cache is updated as soon as the UPDATE runs. If the caller later
    ''' rolls back, the cached Salestaxes still shows the new value until LoadItem reads the row
    ''' again.
    ''' </summary>
    Public Property Salestaxes(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Decimal
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Salestaxes

            Return CheckLoaded(LoadItem(Serial), Serial).Salestaxes
        End Get
        Set(ByVal value As Decimal)
            If UpdateDB Then
                Dim sql As New StringBuilder("Update Documents set ")
                Dim ColName As String = GetColumnName(EnumColumns.Salestaxes)
                sql.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Conx As SqlConnection = Nothing
                Dim IsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Conx = New SqlConnection(ConStr)
                Else
                    Conx = DBTrans.Connection
                    IsTrans = True
                End If
                Using Cmd As New SqlCommand(sql.ToString, Conx)
                    sql = Nothing
                    Cmd.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If IsTrans Then
                            Cmd.Transaction = DBTrans
                        Else
                            Conx.Open()
                        End If

                        Cmd.ExecuteNonQuery()

                        If Not IsTrans Then
                            Conx.Close()
                        End If
                    Catch ex As Exception
                        If IsTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Documents.Salestaxes")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not IsTrans Then
                            Conx.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Salestaxes = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Discount is its own column, apart from Discount1, Discount2 and Discount3, each with its own
    ''' property; nothing here combines them.
    ''' </summary>
    Public Property Discount(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Decimal
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Discount

            Return CheckLoaded(LoadItem(Serial), Serial).Discount
        End Get
        Set(ByVal value As Decimal)
            If UpdateDB Then
                Dim sql As New StringBuilder("Update Documents set ")
                Dim ColName As String = GetColumnName(EnumColumns.Discount)
                sql.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Conx As SqlConnection = Nothing
                Dim IsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Conx = New SqlConnection(ConStr)
                Else
                    Conx = DBTrans.Connection
                    IsTrans = True
                End If
                Using Cmd As New SqlCommand(sql.ToString, Conx)
                    sql = Nothing
                    Cmd.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If IsTrans Then
                            Cmd.Transaction = DBTrans
                        Else
                            Conx.Open()
                        End If

                        Cmd.ExecuteNonQuery()

                        If Not IsTrans Then
                            Conx.Close()
                        End If
                    Catch ex As Exception
                        If IsTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Documents.Discount")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not IsTrans Then
                            Conx.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Discount = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Example inside a transaction tr: Additions(42, True, True, tr) = 5D runs the UPDATE on tr's
    ''' connection with the command enlisted in tr, and the change becomes permanent only when the
    ''' caller commits tr.
    ''' </summary>
    Public Property Additions(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Decimal
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Additions

            Return CheckLoaded(LoadItem(Serial), Serial).Additions
        End Get
        Set(ByVal value As Decimal)
            If UpdateDB Then
                Dim sql As New StringBuilder("Update Documents set ")
                Dim ColName As String = GetColumnName(EnumColumns.Additions)
                sql.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Conx As SqlConnection = Nothing
                Dim IsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Conx = New SqlConnection(ConStr)
                Else
                    Conx = DBTrans.Connection
                    IsTrans = True
                End If
                Using Cmd As New SqlCommand(sql.ToString, Conx)
                    sql = Nothing
                    Cmd.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If IsTrans Then
                            Cmd.Transaction = DBTrans
                        Else
                            Conx.Open()
                        End If

                        Cmd.ExecuteNonQuery()

                        If Not IsTrans Then
                            Conx.Close()
                        End If
                    Catch ex As Exception
                        If IsTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Documents.Additions")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not IsTrans Then
                            Conx.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Additions = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' String column. LoadItem reads a NULL Remarks as "", so the getter cannot tell NULL from
    ''' empty text. The setter sends the string as a parameter, so quotes in it need no escaping.
    ''' </summary>
    Public Property Remarks(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As String
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Remarks

            Return CheckLoaded(LoadItem(Serial), Serial).Remarks
        End Get
        Set(ByVal value As String)
            If UpdateDB Then
                Dim sql As New StringBuilder("Update Documents set ")
                Dim ColName As String = GetColumnName(EnumColumns.Remarks)
                sql.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Conx As SqlConnection = Nothing
                Dim IsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Conx = New SqlConnection(ConStr)
                Else
                    Conx = DBTrans.Connection
                    IsTrans = True
                End If
                Using Cmd As New SqlCommand(sql.ToString, Conx)
                    sql = Nothing
                    ' The value should be a string, "" included. A Nothing value leaves the
                    ' parameter without a value, which SqlClient reports as a parameter not
                    ' supplied, and the update fails into the catch.
                    Cmd.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If IsTrans Then
                            Cmd.Transaction = DBTrans
                        Else
                            Conx.Open()
                        End If

                        Cmd.ExecuteNonQuery()

                        If Not IsTrans Then
                            Conx.Close()
                        End If
                    Catch ex As Exception
                        If IsTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Documents.Remarks")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not IsTrans Then
                            Conx.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Remarks = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Assigning through a Serial other than the cached one changes only the database; the cached
    ''' object, if any, keeps its own Scode.
    ''' </summary>
    Public Property Scode(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Scode

            Return CheckLoaded(LoadItem(Serial), Serial).Scode
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim sql As New StringBuilder("Update Documents set ")
                Dim ColName As String = GetColumnName(EnumColumns.Scode)
                sql.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Conx As SqlConnection = Nothing
                Dim IsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Conx = New SqlConnection(ConStr)
                Else
                    Conx = DBTrans.Connection
                    IsTrans = True
                End If
                Using Cmd As New SqlCommand(sql.ToString, Conx)
                    sql = Nothing
                    Cmd.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If IsTrans Then
                            Cmd.Transaction = DBTrans
                        Else
                            Conx.Open()
                        End If

                        Cmd.ExecuteNonQuery()

                        If Not IsTrans Then
                            Conx.Close()
                        End If
                    Catch ex As Exception
                        If IsTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Documents.Scode")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not IsTrans Then
                            Conx.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Scode = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' String column read with CStr in LoadItem. The value is passed to SQL unchanged, so any
    ''' length limit is the column's own.
    ''' </summary>
    Public Property Movetext(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As String
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Movetext

            Return CheckLoaded(LoadItem(Serial), Serial).Movetext
        End Get
        Set(ByVal value As String)
            If UpdateDB Then
                Dim sql As New StringBuilder("Update Documents set ")
                Dim ColName As String = GetColumnName(EnumColumns.Movetext)
                sql.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Conx As SqlConnection = Nothing
                Dim IsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Conx = New SqlConnection(ConStr)
                Else
                    Conx = DBTrans.Connection
                    IsTrans = True
                End If
                Using Cmd As New SqlCommand(sql.ToString, Conx)
                    sql = Nothing
                    Cmd.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If IsTrans Then
                            Cmd.Transaction = DBTrans
                        Else
                            Conx.Open()
                        End If

                        Cmd.ExecuteNonQuery()

                        If Not IsTrans Then
                            Conx.Close()
                        End If
                    Catch ex As Exception
                        If IsTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Documents.Movetext")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not IsTrans Then
                            Conx.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Movetext = value
            End If
        End Set
    End Property

    Public Property Basedocument(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Basedocument

            Return CheckLoaded(LoadItem(Serial), Serial).Basedocument
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim sql As New StringBuilder("Update Documents set ")
                Dim ColName As String = GetColumnName(EnumColumns.Basedocument)
                sql.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Conx As SqlConnection = Nothing
                Dim IsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Conx = New SqlConnection(ConStr)
                Else
                    Conx = DBTrans.Connection
                    IsTrans = True
                End If
                Using Cmd As New SqlCommand(sql.ToString, Conx)
                    sql = Nothing
                    Cmd.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If IsTrans Then
                            Cmd.Transaction = DBTrans
                        Else
                            Conx.Open()
                        End If

                        Cmd.ExecuteNonQuery()

                        If Not IsTrans Then
                            Conx.Close()
                        End If
                    Catch ex As Exception
                        If IsTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Documents.Basedocument")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not IsTrans Then
                            Conx.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Basedocument = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' With UpdateInternalObj False the database changes but the cache does not, so a later
    ''' Salesman(42) read answered from a cache holding 42 returns the old value until LoadItem runs
    ''' again.
    ''' </summary>
    Public Property Salesman(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Salesman

            Return CheckLoaded(LoadItem(Serial), Serial).Salesman
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim sql As New StringBuilder("Update Documents set ")
                Dim ColName As String = GetColumnName(EnumColumns.Salesman)
                sql.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Conx As SqlConnection = Nothing
                Dim IsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Conx = New SqlConnection(ConStr)
                Else
                    Conx = DBTrans.Connection
                    IsTrans = True
                End If
                Using Cmd As New SqlCommand(sql.ToString, Conx)
                    sql = Nothing
                    Cmd.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If IsTrans Then
                            Cmd.Transaction = DBTrans
                        Else
                            Conx.Open()
                        End If

                        Cmd.ExecuteNonQuery()

                        If Not IsTrans Then
                            Conx.Close()
                        End If
                    Catch ex As Exception
                        If IsTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Documents.Salesman")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not IsTrans Then
                            Conx.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Salesman = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Kept as an Integer, not a Boolean; any Integer assigned is written as it is.
    ''' </summary>
    Public Property Hasmovement(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Hasmovement

            Return CheckLoaded(LoadItem(Serial), Serial).Hasmovement
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim sql As New StringBuilder("Update Documents set ")
                Dim ColName As String = GetColumnName(EnumColumns.Hasmovement)
                sql.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Conx As SqlConnection = Nothing
                Dim IsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Conx = New SqlConnection(ConStr)
                Else
                    Conx = DBTrans.Connection
                    IsTrans = True
                End If
                Using Cmd As New SqlCommand(sql.ToString, Conx)
                    sql = Nothing
                    Cmd.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If IsTrans Then
                            Cmd.Transaction = DBTrans
                        Else
                            Conx.Open()
                        End If

                        Cmd.ExecuteNonQuery()

                        If Not IsTrans Then
                            Conx.Close()
                        End If
                    Catch ex As Exception
                        If IsTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Documents.Hasmovement")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not IsTrans Then
                            Conx.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Hasmovement = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' After Dispose or a failed load, DataObj is Nothing, so Pos(42) goes straight to LoadItem and
    ''' CheckLoaded.
    ''' </summary>
    Public Property Pos(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Pos

            Return CheckLoaded(LoadItem(Serial), Serial).Pos
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim sql As New StringBuilder("Update Documents set ")
                Dim ColName As String = GetColumnName(EnumColumns.Pos)
                sql.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Conx As SqlConnection = Nothing
                Dim IsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Conx = New SqlConnection(ConStr)
                Else
                    Conx = DBTrans.Connection
                    IsTrans = True
                End If
                Using Cmd As New SqlCommand(sql.ToString, Conx)
                    sql = Nothing
                    Cmd.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If IsTrans Then
                            Cmd.Transaction = DBTrans
                        Else
                            Conx.Open()
                        End If

                        Cmd.ExecuteNonQuery()

                        If Not IsTrans Then
                            Conx.Close()
                        End If
                    Catch ex As Exception
                        If IsTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Documents.Pos")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not IsTrans Then
                            Conx.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Pos = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Date column read with CDate; AddWithValue sends the assigned Date as a DateTime parameter.
    ''' </summary>
    Public Property Servernow(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Date
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Servernow

            Return CheckLoaded(LoadItem(Serial), Serial).Servernow
        End Get
        Set(ByVal value As Date)
            If UpdateDB Then
                Dim sql As New StringBuilder("Update Documents set ")
                Dim ColName As String = GetColumnName(EnumColumns.Servernow)
                sql.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Conx As SqlConnection = Nothing
                Dim IsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Conx = New SqlConnection(ConStr)
                Else
                    Conx = DBTrans.Connection
                    IsTrans = True
                End If
                Using Cmd As New SqlCommand(sql.ToString, Conx)
                    sql = Nothing
                    ' An untouched documentInfo holds Date's default value in Servernow, and that
                    ' default is what gets sent if it is saved unchanged.
                    Cmd.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If IsTrans Then
                            Cmd.Transaction = DBTrans
                        Else
                            Conx.Open()
                        End If

                        Cmd.ExecuteNonQuery()

                        If Not IsTrans Then
                            Conx.Close()
                        End If
                    Catch ex As Exception
                        If IsTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Documents.Servernow")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not IsTrans Then
                            Conx.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Servernow = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Without a transaction, every assignment opens its own connection and sends its own
    ''' statement, so setting several columns costs one round trip per column; SaveData writes all
    ''' of them in one statement.
    ''' </summary>
    Public Property Safemove(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Safemove

            Return CheckLoaded(LoadItem(Serial), Serial).Safemove
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim sql As New StringBuilder("Update Documents set ")
                Dim ColName As String = GetColumnName(EnumColumns.Safemove)
                sql.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Conx As SqlConnection = Nothing
                Dim IsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Conx = New SqlConnection(ConStr)
                Else
                    Conx = DBTrans.Connection
                    IsTrans = True
                End If
                Using Cmd As New SqlCommand(sql.ToString, Conx)
                    sql = Nothing
                    Cmd.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If IsTrans Then
                            Cmd.Transaction = DBTrans
                        Else
                            Conx.Open()
                        End If

                        Cmd.ExecuteNonQuery()

                        If Not IsTrans Then
                            Conx.Close()
                        End If
                    Catch ex As Exception
                        If IsTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Documents.Safemove")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not IsTrans Then
                            Conx.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Safemove = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Decimal read with CDec. Discount1, Discount2 and Discount3 share this code shape, but each
    ''' updates only its own column.
    ''' </summary>
    Public Property Discount1(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Decimal
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Discount1

            Return CheckLoaded(LoadItem(Serial), Serial).Discount1
        End Get
        Set(ByVal value As Decimal)
            If UpdateDB Then
                Dim sql As New StringBuilder("Update Documents set ")
                Dim ColName As String = GetColumnName(EnumColumns.Discount1)
                sql.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Conx As SqlConnection = Nothing
                Dim IsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Conx = New SqlConnection(ConStr)
                Else
                    Conx = DBTrans.Connection
                    IsTrans = True
                End If
                Using Cmd As New SqlCommand(sql.ToString, Conx)
                    sql = Nothing
                    Cmd.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If IsTrans Then
                            Cmd.Transaction = DBTrans
                        Else
                            Conx.Open()
                        End If

                        Cmd.ExecuteNonQuery()

                        If Not IsTrans Then
                            Conx.Close()
                        End If
                    Catch ex As Exception
                        If IsTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Documents.Discount1")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not IsTrans Then
                            Conx.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Discount1 = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Example: with the cache holding Serial 42, Discount2(42) = 2.5D updates row 42 and then sets
    ''' DataObj.Discount2 to 2.5, so the next Discount2(42) read needs no query.
    ''' </summary>
    Public Property Discount2(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Decimal
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Discount2

            Return CheckLoaded(LoadItem(Serial), Serial).Discount2
        End Get
        Set(ByVal value As Decimal)
            If UpdateDB Then
                Dim sql As New StringBuilder("Update Documents set ")
                Dim ColName As String = GetColumnName(EnumColumns.Discount2)
                sql.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Conx As SqlConnection = Nothing
                Dim IsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Conx = New SqlConnection(ConStr)
                Else
                    Conx = DBTrans.Connection
                    IsTrans = True
                End If
                Using Cmd As New SqlCommand(sql.ToString, Conx)
                    sql = Nothing
                    Cmd.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If IsTrans Then
                            Cmd.Transaction = DBTrans
                        Else
                            Conx.Open()
                        End If

                        Cmd.ExecuteNonQuery()

                        If Not IsTrans Then
                            Conx.Close()
                        End If
                    Catch ex As Exception
                        If IsTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Documents.Discount2")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not IsTrans Then
                            Conx.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Discount2 = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Held as an Integer, like Movedate; no conversion to or from Date happens here.
    ''' </summary>
    Public Property Duedate(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Duedate

            Return CheckLoaded(LoadItem(Serial), Serial).Duedate
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim sql As New StringBuilder("Update Documents set ")
                Dim ColName As String = GetColumnName(EnumColumns.Duedate)
                sql.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Conx As SqlConnection = Nothing
                Dim IsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Conx = New SqlConnection(ConStr)
                Else
                    Conx = DBTrans.Connection
                    IsTrans = True
                End If
                Using Cmd As New SqlCommand(sql.ToString, Conx)
                    sql = Nothing
                    Cmd.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If IsTrans Then
                            Cmd.Transaction = DBTrans
                        Else
                            Conx.Open()
                        End If

                        Cmd.ExecuteNonQuery()

                        If Not IsTrans Then
                            Conx.Close()
                        End If
                    Catch ex As Exception
                        If IsTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Documents.Duedate")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not IsTrans Then
                            Conx.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Duedate = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' A separate Integer column from Doctype; the two are read and written independently.
    ''' </summary>
    Public Property Docclass(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Docclass

            Return CheckLoaded(LoadItem(Serial), Serial).Docclass
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim sql As New StringBuilder("Update Documents set ")
                Dim ColName As String = GetColumnName(EnumColumns.Docclass)
                sql.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Conx As SqlConnection = Nothing
                Dim IsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Conx = New SqlConnection(ConStr)
                Else
                    Conx = DBTrans.Connection
                    IsTrans = True
                End If
                Using Cmd As New SqlCommand(sql.ToString, Conx)
                    sql = Nothing
                    Cmd.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If IsTrans Then
                            Cmd.Transaction = DBTrans
                        Else
                            Conx.Open()
                        End If

                        Cmd.ExecuteNonQuery()

                        If Not IsTrans Then
                            Conx.Close()
                        End If
                    Catch ex As Exception
                        If IsTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Documents.Docclass")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not IsTrans Then
                            Conx.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Docclass = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Discount3 sits after Docclass in EnumColumns, but GetColumnName maps by member, not
    ''' position, so the order of members does not affect the SQL.
    ''' </summary>
    Public Property Discount3(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Decimal
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Discount3

            Return CheckLoaded(LoadItem(Serial), Serial).Discount3
        End Get
        Set(ByVal value As Decimal)
            If UpdateDB Then
                Dim sql As New StringBuilder("Update Documents set ")
                Dim ColName As String = GetColumnName(EnumColumns.Discount3)
                sql.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Conx As SqlConnection = Nothing
                Dim IsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Conx = New SqlConnection(ConStr)
                Else
                    Conx = DBTrans.Connection
                    IsTrans = True
                End If
                Using Cmd As New SqlCommand(sql.ToString, Conx)
                    sql = Nothing
                    Cmd.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If IsTrans Then
                            Cmd.Transaction = DBTrans
                        Else
                            Conx.Open()
                        End If

                        Cmd.ExecuteNonQuery()

                        If Not IsTrans Then
                            Conx.Close()
                        End If
                    Catch ex As Exception
                        If IsTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Documents.Discount3")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not IsTrans Then
                            Conx.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Discount3 = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' While the cache holds the Serial, reads never query, even if the row has since changed in
    ''' the database; only LoadItem refreshes the cache.
    ''' </summary>
    Public Property Shift(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Shift

            Return CheckLoaded(LoadItem(Serial), Serial).Shift
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim sql As New StringBuilder("Update Documents set ")
                Dim ColName As String = GetColumnName(EnumColumns.Shift)
                sql.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Conx As SqlConnection = Nothing
                Dim IsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Conx = New SqlConnection(ConStr)
                Else
                    Conx = DBTrans.Connection
                    IsTrans = True
                End If
                Using Cmd As New SqlCommand(sql.ToString, Conx)
                    sql = Nothing
                    Cmd.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If IsTrans Then
                            Cmd.Transaction = DBTrans
                        Else
                            Conx.Open()
                        End If

                        Cmd.ExecuteNonQuery()

                        If Not IsTrans Then
                            Conx.Close()
                        End If
                    Catch ex As Exception
                        If IsTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Documents.Shift")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not IsTrans Then
                            Conx.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Shift = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Integer column read through CInt, following the same cache rule as Code; failures outside a
    ''' transaction are logged under " ::Documents.Cc".
    ''' </summary>
    Public Property Cc(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Cc

            Return CheckLoaded(LoadItem(Serial), Serial).Cc
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim sql As New StringBuilder("Update Documents set ")
                Dim ColName As String = GetColumnName(EnumColumns.Cc)
                sql.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Conx As SqlConnection = Nothing
                Dim IsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Conx = New SqlConnection(ConStr)
                Else
                    Conx = DBTrans.Connection
                    IsTrans = True
                End If
                Using Cmd As New SqlCommand(sql.ToString, Conx)
                    sql = Nothing
                    Cmd.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If IsTrans Then
                            Cmd.Transaction = DBTrans
                        Else
                            Conx.Open()
                        End If

                        Cmd.ExecuteNonQuery()

                        If Not IsTrans Then
                            Conx.Close()
                        End If
                    Catch ex As Exception
                        If IsTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Documents.Cc")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not IsTrans Then
                            Conx.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Cc = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Coin is an Integer column and Coinrate a Decimal one, each with its own property, so
    ''' changing Coin leaves the stored Coinrate as it was.
    ''' </summary>
    Public Property Coin(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Coin

            Return CheckLoaded(LoadItem(Serial), Serial).Coin
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim sql As New StringBuilder("Update Documents set ")
                Dim ColName As String = GetColumnName(EnumColumns.Coin)
                sql.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Conx As SqlConnection = Nothing
                Dim IsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Conx = New SqlConnection(ConStr)
                Else
                    Conx = DBTrans.Connection
                    IsTrans = True
                End If
                Using Cmd As New SqlCommand(sql.ToString, Conx)
                    sql = Nothing
                    Cmd.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If IsTrans Then
                            Cmd.Transaction = DBTrans
                        Else
                            Conx.Open()
                        End If

                        Cmd.ExecuteNonQuery()

                        If Not IsTrans Then
                            Conx.Close()
                        End If
                    Catch ex As Exception
                        If IsTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Documents.Coin")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not IsTrans Then
                            Conx.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Coin = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Decimal column read with CDec. For example, Coinrate(42) = 3.75D sends 3.75 as a decimal
    ''' parameter for row 42.
    ''' </summary>
    Public Property Coinrate(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Decimal
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Coinrate

            Return CheckLoaded(LoadItem(Serial), Serial).Coinrate
        End Get
        Set(ByVal value As Decimal)
            If UpdateDB Then
                Dim sql As New StringBuilder("Update Documents set ")
                Dim ColName As String = GetColumnName(EnumColumns.Coinrate)
                sql.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Conx As SqlConnection = Nothing
                Dim IsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Conx = New SqlConnection(ConStr)
                Else
                    Conx = DBTrans.Connection
                    IsTrans = True
                End If
                Using Cmd As New SqlCommand(sql.ToString, Conx)
                    sql = Nothing
                    Cmd.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If IsTrans Then
                            Cmd.Transaction = DBTrans
                        Else
                            Conx.Open()
                        End If

                        Cmd.ExecuteNonQuery()

                        If Not IsTrans Then
                            Conx.Close()
                        End If
                    Catch ex As Exception
                        If IsTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Documents.Coinrate")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not IsTrans Then
                            Conx.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Coinrate = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' With UpdateDB False and UpdateInternalObj False, an assignment does nothing at all.
    ''' </summary>
    Public Property Activity(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Activity

            Return CheckLoaded(LoadItem(Serial), Serial).Activity
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim sql As New StringBuilder("Update Documents set ")
                Dim ColName As String = GetColumnName(EnumColumns.Activity)
                sql.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Conx As SqlConnection = Nothing
                Dim IsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Conx = New SqlConnection(ConStr)
                Else
                    Conx = DBTrans.Connection
                    IsTrans = True
                End If
                Using Cmd As New SqlCommand(sql.ToString, Conx)
                    sql = Nothing
                    Cmd.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If IsTrans Then
                            Cmd.Transaction = DBTrans
                        Else
                            Conx.Open()
                        End If

                        Cmd.ExecuteNonQuery()

                        If Not IsTrans Then
                            Conx.Close()
                        End If
                    Catch ex As Exception
                        If IsTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Documents.Activity")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not IsTrans Then
                            Conx.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Activity = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Visatype, Visano, Visacustomername, Visacommission and VisaPayment are independent columns,
    ''' each updated alone by its own property.
    ''' </summary>
    Public Property Visatype(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Visatype

            Return CheckLoaded(LoadItem(Serial), Serial).Visatype
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim sql As New StringBuilder("Update Documents set ")
                Dim ColName As String = GetColumnName(EnumColumns.Visatype)
                sql.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Conx As SqlConnection = Nothing
                Dim IsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Conx = New SqlConnection(ConStr)
                Else
                    Conx = DBTrans.Connection
                    IsTrans = True
                End If
                Using Cmd As New SqlCommand(sql.ToString, Conx)
                    sql = Nothing
                    Cmd.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If IsTrans Then
                            Cmd.Transaction = DBTrans
                        Else
                            Conx.Open()
                        End If

                        Cmd.ExecuteNonQuery()

                        If Not IsTrans Then
                            Conx.Close()
                        End If
                    Catch ex As Exception
                        If IsTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Documents.Visatype")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not IsTrans Then
                            Conx.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Visatype = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Kept as a String, so leading zeros and any other characters pass to the column unchanged.
    ''' </summary>
    Public Property Visano(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As String
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Visano

            Return CheckLoaded(LoadItem(Serial), Serial).Visano
        End Get
        Set(ByVal value As String)
            If UpdateDB Then
                Dim sql As New StringBuilder("Update Documents set ")
                Dim ColName As String = GetColumnName(EnumColumns.Visano)
                sql.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Conx As SqlConnection = Nothing
                Dim IsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Conx = New SqlConnection(ConStr)
                Else
                    Conx = DBTrans.Connection
                    IsTrans = True
                End If
                Using Cmd As New SqlCommand(sql.ToString, Conx)
                    sql = Nothing
                    Cmd.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If IsTrans Then
                            Cmd.Transaction = DBTrans
                        Else
                            Conx.Open()
                        End If

                        Cmd.ExecuteNonQuery()

                        If Not IsTrans Then
                            Conx.Close()
                        End If
                    Catch ex As Exception
                        If IsTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Documents.Visano")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not IsTrans Then
                            Conx.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Visano = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' String column; a NULL in the database reads back as "" through LoadItem's IsDBNull test.
    ''' </summary>
    Public Property Visacustomername(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As String
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Visacustomername

            Return CheckLoaded(LoadItem(Serial), Serial).Visacustomername
        End Get
        Set(ByVal value As String)
            If UpdateDB Then
                Dim sql As New StringBuilder("Update Documents set ")
                Dim ColName As String = GetColumnName(EnumColumns.Visacustomername)
                sql.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Conx As SqlConnection = Nothing
                Dim IsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Conx = New SqlConnection(ConStr)
                Else
                    Conx = DBTrans.Connection
                    IsTrans = True
                End If
                Using Cmd As New SqlCommand(sql.ToString, Conx)
                    sql = Nothing
                    Cmd.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If IsTrans Then
                            Cmd.Transaction = DBTrans
                        Else
                            Conx.Open()
                        End If

                        Cmd.ExecuteNonQuery()

                        If Not IsTrans Then
                            Conx.Close()
                        End If
                    Catch ex As Exception
                        If IsTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Documents.Visacustomername")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not IsTrans Then
                            Conx.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Visacustomername = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Decimal column stored as given; nothing here derives it from Amount or VisaPayment.
    ''' </summary>
    Public Property Visacommission(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Decimal
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Visacommission

            Return CheckLoaded(LoadItem(Serial), Serial).Visacommission
        End Get
        Set(ByVal value As Decimal)
            If UpdateDB Then
                Dim sql As New StringBuilder("Update Documents set ")
                Dim ColName As String = GetColumnName(EnumColumns.Visacommission)
                sql.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Conx As SqlConnection = Nothing
                Dim IsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Conx = New SqlConnection(ConStr)
                Else
                    Conx = DBTrans.Connection
                    IsTrans = True
                End If
                Using Cmd As New SqlCommand(sql.ToString, Conx)
                    sql = Nothing
                    Cmd.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If IsTrans Then
                            Cmd.Transaction = DBTrans
                        Else
                            Conx.Open()
                        End If

                        Cmd.ExecuteNonQuery()

                        If Not IsTrans Then
                            Conx.Close()
                        End If
                    Catch ex As Exception
                        If IsTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Documents.Visacommission")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not IsTrans Then
                            Conx.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Visacommission = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' GetColumnName returns exactly "InventorySideCode", and that text serves as both the column
    ''' name and the parameter name.
    ''' </summary>
    Public Property InventorySideCode(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.InventorySideCode

            Return CheckLoaded(LoadItem(Serial), Serial).InventorySideCode
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim sql As New StringBuilder("Update Documents set ")
                Dim ColName As String = GetColumnName(EnumColumns.InventorySideCode)
                sql.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Conx As SqlConnection = Nothing
                Dim IsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Conx = New SqlConnection(ConStr)
                Else
                    Conx = DBTrans.Connection
                    IsTrans = True
                End If
                Using Cmd As New SqlCommand(sql.ToString, Conx)
                    sql = Nothing
                    Cmd.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If IsTrans Then
                            Cmd.Transaction = DBTrans
                        Else
                            Conx.Open()
                        End If

                        Cmd.ExecuteNonQuery()

                        If Not IsTrans Then
                            Conx.Close()
                        End If
                    Catch ex As Exception
                        If IsTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Documents.InventorySideCode")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not IsTrans Then
                            Conx.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.InventorySideCode = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Integer column. If the load for a getter call fails, CheckLoaded receives Nothing, so what
    ''' the caller sees then depends on CheckLoaded.
    ''' </summary>
    Public Property Vehicle(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Vehicle

            Return CheckLoaded(LoadItem(Serial), Serial).Vehicle
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim sql As New StringBuilder("Update Documents set ")
                Dim ColName As String = GetColumnName(EnumColumns.Vehicle)
                sql.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Conx As SqlConnection = Nothing
                Dim IsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Conx = New SqlConnection(ConStr)
                Else
                    Conx = DBTrans.Connection
                    IsTrans = True
                End If
                Using Cmd As New SqlCommand(sql.ToString, Conx)
                    sql = Nothing
                    Cmd.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If IsTrans Then
                            Cmd.Transaction = DBTrans
                        Else
                            Conx.Open()
                        End If

                        Cmd.ExecuteNonQuery()

                        If Not IsTrans Then
                            Conx.Close()
                        End If
                    Catch ex As Exception
                        If IsTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Documents.Vehicle")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not IsTrans Then
                            Conx.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Vehicle = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Like every per-column property, it builds its UPDATE from GetColumnName, so the column name
    ''' is fixed text and only the value is a parameter.
    ''' </summary>
    Public Property VisaPayment(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Decimal
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.VisaPayment

            Return CheckLoaded(LoadItem(Serial), Serial).VisaPayment
        End Get
        Set(ByVal value As Decimal)
            If UpdateDB Then
                Dim sql As New StringBuilder("Update Documents set ")
                Dim ColName As String = GetColumnName(EnumColumns.VisaPayment)
                sql.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Conx As SqlConnection = Nothing
                Dim IsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Conx = New SqlConnection(ConStr)
                Else
                    Conx = DBTrans.Connection
                    IsTrans = True
                End If
                Using Cmd As New SqlCommand(sql.ToString, Conx)
                    sql = Nothing
                    Cmd.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If IsTrans Then
                            Cmd.Transaction = DBTrans
                        Else
                            Conx.Open()
                        End If

                        Cmd.ExecuteNonQuery()

                        If Not IsTrans Then
                            Conx.Close()
                        End If
                    Catch ex As Exception
                        If IsTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Documents.VisaPayment")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not IsTrans Then
                            Conx.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                ' The mirror step runs only after a successful UPDATE or when UpdateDB is False,
                ' since a failed UPDATE throws before reaching it.
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.VisaPayment = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns the SQL column name for a member. Each named member maps to text equal to its own
    ''' name, and NoColumnName maps to "". Only a numeric value outside the enum reaches Case Else,
    ''' where ToString gives its digits; for example, CType(99, EnumColumns) yields "99".
    ''' </summary>
    Public Function GetColumnName(ByVal Col As EnumColumns) As String
        Select Case Col
            Case EnumColumns.Movedate
                GetColumnName = "Movedate"
            Case EnumColumns.Serial
                GetColumnName = "Serial"
            Case EnumColumns.Code
                GetColumnName = "Code"
            Case EnumColumns.Doctype
                GetColumnName = "Doctype"
            Case EnumColumns.Store
                GetColumnName = "Store"
            Case EnumColumns.Sidecode
                GetColumnName = "Sidecode"
            Case EnumColumns.Amount
                GetColumnName = "Amount"
            Case EnumColumns.Salestaxes
                GetColumnName = "Salestaxes"
            Case EnumColumns.Discount
                GetColumnName = "Discount"
            Case EnumColumns.Additions
                GetColumnName = "Additions"
            Case EnumColumns.Remarks
                GetColumnName = "Remarks"
            Case EnumColumns.Scode
                GetColumnName = "Scode"
            Case EnumColumns.Movetext
                GetColumnName = "Movetext"
            Case EnumColumns.Basedocument
                GetColumnName = "Basedocument"
            Case EnumColumns.Salesman
                GetColumnName = "Salesman"
            Case EnumColumns.Hasmovement
                GetColumnName = "Hasmovement"
            Case EnumColumns.Pos
                GetColumnName = "Pos"
            Case EnumColumns.Servernow
                GetColumnName = "Servernow"
            Case EnumColumns.Safemove
                GetColumnName = "Safemove"
            Case EnumColumns.Discount1
                GetColumnName = "Discount1"
            Case EnumColumns.Discount2
                GetColumnName = "Discount2"
            Case EnumColumns.Duedate
                GetColumnName = "Duedate"
            Case EnumColumns.Docclass
                GetColumnName = "Docclass"
            Case EnumColumns.Discount3
                GetColumnName = "Discount3"
            Case EnumColumns.Shift
                GetColumnName = "Shift"
            Case EnumColumns.Cc
                GetColumnName = "Cc"
            Case EnumColumns.Coin
                GetColumnName = "Coin"
            Case EnumColumns.Coinrate
                GetColumnName = "Coinrate"
            Case EnumColumns.Activity
                GetColumnName = "Activity"
            Case EnumColumns.Visatype
                GetColumnName = "Visatype"
            Case EnumColumns.Visano
                GetColumnName = "Visano"
            Case EnumColumns.Visacustomername
                GetColumnName = "Visacustomername"
            Case EnumColumns.Visacommission
                GetColumnName = "Visacommission"
            Case EnumColumns.InventorySideCode
                GetColumnName = "InventorySideCode"
            Case EnumColumns.Vehicle
                GetColumnName = "Vehicle"
            Case EnumColumns.VisaPayment
                GetColumnName = "VisaPayment"
            ' The empty name lets Getfilters leave the column out; in a select or sort list it
            ' would leave an empty entry.
            Case EnumColumns.NoColumnName
                GetColumnName = ""
            Case Else
                GetColumnName = Col.ToString
        End Select
    End Function

    ''' <summary>
    ''' Returns " order by " followed by the bracketed columns, each with " desc" when IsDesc,
    ''' joined by commas, and appends newid() for random order. Example: Amount descending then
    ''' Serial gives " order by [Amount] desc,[Serial]"; with RandomResults it ends in ",newid()";
    ''' with no columns and no random order it returns "", so no ORDER BY is added.
    ''' </summary>
    Private Function GetSortQuery(ByVal SortCols As List(Of SortColumn), Optional ByVal RandomResults As Boolean = False) As String
        Dim sql As New StringBuilder
        With sql
            If Not IsNothing(SortCols) AndAlso SortCols.Count > 0 Then
                .Append(" order by ")
                For Each Sc As SortColumn In SortCols
                    .Append("[").Append(GetColumnName(Sc.Column)).Append("]").Append(IIf(Sc.IsDesc, " desc", "")).Append(",")
                Next
                ' Removes the comma after the last sort column.
                .Remove(.Length - 1, 1)
            End If

            If RandomResults Then
                ' sql.Length shows whether a sort list was written. Random order then becomes a
                ' final tie-breaker after the listed columns, or the only key when there are none.
                If sql.Length > 0 Then
                    .Append(",").Append("newid()")
                Else : .Append(" order by newid() ")
                End If
            End If
        End With

        Return sql.ToString
    End Function

    Private Function Getfilters(ByVal Filters As List(Of Criteria), ByRef PList As List(Of SqlParameter)) As String
        Dim sql As New StringBuilder
        If Not IsNothing(Filters) Then
            With sql
                Dim ShowCriteria As Boolean = True

                For Each Crit As Criteria In Filters
                    ' Reset for each criterion, since only a disabled range turns it off.
                    ShowCriteria = True

                    'Check if it's rangeValues and is enbale or not
                    If Crit.DataType = EnumDataType.RangeValues AndAlso Not IsNothing(Crit.KeyValue) Then
                        ' A RangeValues criterion whose RangeInfo has Enable False is dropped
                        ' whole, connector and brackets included, so a range filter can be
                        ' switched off without removing it from the list. Any bracket placed on
                        ' such a criterion is dropped with it.
                        ShowCriteria = CType(Crit.KeyValue, RangeInfo).Enable
                    End If

                    If ShowCriteria Then
                        'Add And / OR
                        Select Case Crit.ConditionType
                            ' Every written criterion starts with its connector, which reads
                            ' correctly because the query already ends with the condition
                            ' Serial<>0. Empty_ writes no connector.
                            Case EnumCondition_And_Or.And_
                                .Append(" and ")
                            Case EnumCondition_And_Or.OR_
                                .Append(" or ")
                            Case EnumCondition_And_Or.Empty_
                                'Do nothing
                        End Select

                        'Start Brackets
                        Select Case Crit.Position
                            ' The bracket comes after the connector. Example: two Int criteria on
                            ' Store, the first And_ with OpenBracket and the second OR_ with
                            ' CloseBracket, give " and (Store", op, "3 or Store", op, "4)", where
                            ' op is GetOperation's text.
                            Case EnumConditionPosition.OpenBracket
                                .Append("(")
                        End Select

                        ' For Contains, the operation is written before the column as a call:
                        ' GetOperation's text, "(", the column, ", ", the value, and ")" further
                        ' down.
                        If Crit.Operation = EnumOperation.Contains Then
                            .Append(GetOperation(Crit.Operation)).Append("(")
                        End If

                        'Column Name
                        If Not Crit.ColName = EnumColumns.NoColumnName Then .Append(GetColumnName(Crit.ColName))

                        'Operation
                        Select Case Crit.Operation
                            Case EnumOperation.Contains
                                .Append(", ")
                            ' NO_Operation writes no operator, leaving the column and value side
                            ' by side.
                            Case EnumOperation.NO_Operation
                                'No Operation
                            Case Else 'No Need to Show operation when using "Contains" Function
                                .Append(GetOperation(Crit.Operation))
                        End Select

                        'Value
                        Select Case Crit.DataType
                            Case EnumDataType.Txt
                                ' Each text value gets its own parameter from AddFilterParameter, numbered by
                                ' PList.Count, so two text criteria on one column can stand in one query.
                                If Crit.Operation = EnumOperation.Contains Then
                                    ' Contains text is first rewritten by GetSearchQuery.
                                    .Append(AddFilterParameter(GetSearchQuery(Crit.KeyValue.ToString(), Crit.ContainsType), PList))
                                Else : .Append(AddFilterParameter(Crit.KeyValue.ToString(), PList))
                                End If
                            Case EnumDataType.ListOfInteger
                                ' The list text from GetSerialsStrFromList is inserted directly
                                ' into the SQL, not as parameters.
                                .Append(GetSerialsStrFromList(CType(Crit.KeyValue, List(Of Integer))))
                            Case EnumDataType.Int
                                ' Int values are written as literals. CInt throws for a KeyValue
                                ' that cannot be converted, and that exception leaves GetDataTable
                                ' before any query runs.
                                .Append(CInt(Crit.KeyValue))
                            Case EnumDataType.RangeValues
                                ' This is true whenever the branch is reached, because a disabled
                                ' range was skipped above. The two bounds become two parameters,
                                ' such as @fv0 And @fv1.
                                If ShowCriteria Then
                                    Dim ri As RangeInfo = CType(Crit.KeyValue, RangeInfo)
                                    sql.Append(AddFilterParameter(ri.FromValue, PList)).Append(" And ").Append(AddFilterParameter(ri.ToValue, PList))
                                    ri = Nothing
                                End If

                            ' No_DATA writes no value, so the column and operation alone form the
                            ' condition.
                            Case EnumDataType.No_DATA
                                'Nothing
                            Case Else
                                ' Any other type is passed as a parameter holding the value's own
                                ' runtime type, so SqlClient infers the SQL type from the value.
                                .Append(AddFilterParameter(Crit.KeyValue, PList))
                        End Select

                        ' Closes the Contains call opened before the column.
                        If Crit.Operation = EnumOperation.Contains Then
                            .Append(")")
                        End If

                        'Close Brackets
                        Select Case Crit.Position
                            ' The closing bracket comes after the value and ends a group opened by
                            ' an earlier criterion.
                            Case EnumConditionPosition.CloseBracket
                                .Append(")")
                        End Select
                    End If

                Next
            End With
        End If

        Return sql.ToString
    End Function

    Private Function AddFilterParameter(ByVal Value As Object, ByRef PList As List(Of SqlParameter)) As String
        Dim ParamName As String = "@fv" & PList.Count.ToString()
        PList.Add(New SqlParameter(ParamName, If(IsNothing(Value), CObj(DBNull.Value), Value)))
        Return ParamName
    End Function

    ''' <summary>
    ''' Rewrites free text for a Contains criterion. Words are joined by And or Or according to
    ''' ContainsType, except inside a quoted phrase, where they are joined by near. Example: with
    ''' the quotes included, "red shoes" box becomes "red near shoes" And box; red shoes with OR_
    ''' becomes red Or shoes.
    ''' </summary>
    Private Function GetSearchQuery(ByVal Str As String, Optional ByVal ContainsType As EnumCondition_And_Or = EnumCondition_And_Or.And_) As String
        Dim ss As New StringBuilder
        Dim x As Integer
        Dim NeverCheck As Boolean
        ' Splits on spaces and drops the empty words of repeated spaces: "a  b" becomes "a And
        ' b".
        Dim arr() As String = Str.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        For x = 0 To arr.Length - 1
            ' The first word gets no connector; each later word may get one, depending on the
            ' phrase state left by the word before it.
            If x <> 0 Then 'Don;t write the (AND/OR) in the First Time 
                If NeverCheck = True Then 'To Know we are Searching for exact words not Seperated one
                    ' Each token with an odd number of quotes flips the in-phrase state. A
                    ' token holding both quotes, like "box", leaves it as it was. When either
                    ' neighbour is a lone quote token, nothing at all is written between them.
                    If Not arr(x - 1) = ControlChars.Quote And Not arr(x) = ControlChars.Quote Then ss.Append(" near ")
                Else
                    ' Outside a phrase, the connector follows ContainsType. Any other value, such
                    ' as Empty_, writes nothing, so the words run together: red and shoes become
                    ' redshoes.
                    Select Case ContainsType
                        Case EnumCondition_And_Or.And_
                            ss.Append(" And ")
                        Case EnumCondition_And_Or.OR_
                            ss.Append(" Or ")
                    End Select
                End If
            End If
            ' Counts the quotes in the word as the length lost when they are removed. An odd count
            ' toggles the phrase state, after this word's connector has been written. Example: the
            ' token "red has one quote and opens a phrase, and shoes" has one and closes it.
            If (arr(x).Length - arr(x).Replace(ControlChars.Quote, "").Length) Mod 2 = 1 Then
                If NeverCheck = True Then
                    NeverCheck = False
                Else : NeverCheck = True
                End If
            End If

            ' Words are appended as they are, quotes included, so the quotes remain in the search
            ' text.
            ss.Append(arr(x))
        Next
        Return ss.ToString
    End Function

    ''' <summary>
    ''' Removes common English words, single letters and single digits from s, each together with an
    ''' optional space on either side, then collapses runs of whitespace and trims. Matching ignores
    ''' case. Example: "Is it a box" becomes "box".
    ''' </summary>
    Public Function StripNoiseWords(ByVal s As String) As String 'Remove the Word  " is"
        ' Each alternative is bounded by \b, so a word is removed only when whole: "is" is
        ' removed, but "island" stays.
        Const noise As String = "\s?\b(?:about|1|after|2|all|also|3|an|4|and|5|another|6|any|7|are|8|as|9|at|0|be|$|because|been|before|being|between|both|but|by|came|can|come|could|did|do|does|each|else|for|from|get|got|has|had|he|have|her|here|him|himself|his|how|if|in|into|is|it|its|just|like|make|many|me|might|more|most|much|must|my|never|no|now|of|on|only|or|other|our|out|over|re|said|same|see|should|since|so|some|still|such|take|than|that|the|their|them|then|there|these|they|this|those|through|to|too|under|up|use|very|want|was|way|we|well|were|what|when|where|which|while|who|will|with|would|you|your|a|b|c|d|e|f|g|h|i|j|k|l|m|n|o|p|q|r|s|t|u|v|w|x|y|z)\b\s?"
        ' Each match is replaced by one space so that neighbouring words never fuse; for example,
        ' "red is box" becomes "red box".
        Dim cleaned As String = Text.RegularExpressions.Regex.Replace(s, noise, " ", Text.RegularExpressions.RegexOptions.IgnoreCase)
        ' Collapses the runs of spaces left by the removals into single spaces before the final
        ' trim.
        cleaned = Text.RegularExpressions.Regex.Replace(cleaned, "\s+", " ")
        Return cleaned.Trim()
    End Function


    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Clears the cache the first time only; later calls find disposedValue set and change
        ' nothing. After disposal the properties still work, loading rows again and refilling
        ' DataObj.
        If Not Me.disposedValue Then
            DataObj = Nothing
        End If
        ' Set on every call, so repeated Dispose calls stay harmless.
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        ' Tells the garbage collector not to run a finalizer for this object, since Dispose has
        ' already run.
        GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class
