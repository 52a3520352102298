' Reads and writes rows of the income table. AddIncomeRecordinTrans inserts a row inside a
' caller's transaction, and GetIncomeRecordDataObj loads one row into an ObjIncomeRecord.
' GetIncomeTransactionsDataTable builds a parameterised select from lists of EnumColumns, Criteria
' and SortColumn values, with GetColumnName and GetOperation turning the enums into SQL text.
' GetAllIncomeSummaryReport sums amounts per itype over a date range. Instances keep a serial and
' a connection string for the instance queries.
Imports System.Data.SqlClient
Imports SoftexEngine
Imports StartupRoutines
Public Class ItypeAccount
    Implements IDisposable
    Private Serial As Integer = 0
    Private ConnStr As String = ""
    Public Sub New(ByVal _ITypeSerial As Integer)
        Serial = _ITypeSerial
        ConnStr = DB.ExposeDbCnString(1234)
    End Sub
    Public Sub New()
        ConnStr = DB.ExposeDbCnString(1234)
    End Sub
    '-------------------------------------------------------------------------------------------------------------------------------------------------------

    Public Enum EnumColumns
        serial
        movedate
        itype
        movetext
        safemove
        guard
        bankmove
        amount
        coin
        coinrate
        cc
        activity
        servernow
        adjustment

    End Enum
    ''' <summary>
    ''' Each mapped name equals the enum member's own name. A member added without a case still
    ''' resolves through ToString.
    ''' </summary>
    Private Shared Function GetColumnName(Col As EnumColumns) As String
        Select Case Col
            Case EnumColumns.serial
                Return "serial"
            Case EnumColumns.movedate
                Return "movedate"
            Case EnumColumns.itype
                Return "itype"
            Case EnumColumns.movetext
                Return "movetext"
            Case EnumColumns.safemove
                Return "safemove"
            Case EnumColumns.guard
                Return "guard"
            Case EnumColumns.bankmove
                Return "bankmove"
            Case EnumColumns.amount
                Return "amount"
            Case EnumColumns.coin
                Return "coin"
            Case EnumColumns.coinrate
                Return "coinrate"
            Case EnumColumns.cc
                Return "cc"
            Case EnumColumns.activity
                Return "activity"
            Case EnumColumns.servernow
                Return "servernow"
            Case EnumColumns.adjustment
                Return "adjustment"
            Case Else
                Return Col.ToString
        End Select
    End Function

    Public Enum EnumDataType
        Int
        Dec
        Txt
        Date_
        Boolean_
        Criteria
    End Enum
    ''' <summary>
    ''' One filter term: the column, how KeyValue is bound, and the comparison used between them.
    ''' </summary>
    Public Class Criteria
        Public ColName As EnumColumns, DataType As EnumDataType, KeyValue As New Object, Operation As EnumOperation
        Public Sub New(Column As EnumColumns, DataType_ As EnumDataType, Value As Object, Operation_ As EnumOperation)
            Me.ColName = Column
            Me.DataType = DataType_
            Me.KeyValue = Value
            Me.Operation = Operation_
        End Sub
    End Class
    Public Enum EnumOperation
        Equal
        LessThan
        LessThanAndEqual
        GreaterThan
        GreaterThanAndEqual
        NotEqual
        Like_
    End Enum
    ''' <summary>
    ''' One order-by entry. IsDesc appends desc, and ascending is the default.
    ''' </summary>
    Public Class SortColumn
        Public Column As EnumColumns, IsDesc As Boolean = False
        Public Sub New(Col As EnumColumns, Optional IsDescending As Boolean = False)
            Me.Column = Col : Me.IsDesc = IsDescending
        End Sub
    End Class

    Public Class ObjIncomeRecord
        Public serial, movedate, itype As Integer, movetext As String = ""
        Public safemove, guard, bankmove, coin, cc, activity As Integer
        Public amount, coinrate As Decimal
        Public servernow As Date
        Public adjustment As Integer
    End Class


    ''' <summary>
    ''' Uses the caller's open connection and transaction and neither commits nor catches, so an
    ''' error propagates for the caller to roll back. servernow is not supplied here. The document
    ''' value goes into a column that EnumColumns does not list.
    ''' </summary>
    Public Shared Sub AddIncomeRecordinTrans(ByVal IType As Integer, ByVal MoveDate As Integer, ByVal Amount As Decimal, ByVal Movetext As String, _
                                            ByVal SafeMove As Integer, ByVal BankMove As Integer, ByVal Guard As Integer, ByVal CC As Integer, ByVal activity As Integer _
                                            , ByRef CN As SqlConnection, ByRef DBTrans As SqlTransaction, ByVal Coin As Integer, ByVal CoinRate As Decimal, ByVal Adjustment As Integer, ByVal _Document As Integer)
        Using SQLCmd As New SqlCommand("insert into income (movedate,itype,movetext,safemove,guard,bankmove,amount,coin,coinrate,cc,activity,adjustment,document) values (@movedate,@itype,@movetext,@safemove,@guard,@bankmove,@amount,@coin,@coinrate,@cc,@activity,@adjustment,@document)", CN, DBTrans)
            With SQLCmd.Parameters
                .AddWithValue("@itype", IType)
                .AddWithValue("@movedate", MoveDate)
                .AddWithValue("@movetext", Movetext)
                .AddWithValue("@safemove", SafeMove)
                .AddWithValue("@bankmove", BankMove)
                .AddWithValue("@guard", Guard)
                .AddWithValue("@amount", Amount)
                .AddWithValue("@cc", CC)
                .AddWithValue("@coin", Coin)
                .AddWithValue("@coinrate", CoinRate)
                .AddWithValue("@activity", activity)
                .AddWithValue("@adjustment", Adjustment)
                .AddWithValue("@document", _Document)
            End With
            SQLCmd.ExecuteNonQuery()
        End Using
    End Sub
    
    Public Function GetIncomeTransactionsDataTable(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), Optional ByVal ResultsCount As Integer = 0 _
                                                   , Optional ByVal SortColumns As List(Of SortColumn) = Nothing) As DataTable
        Dim SQLStatement As New Text.StringBuilder("select "), ListParm As New List(Of SqlParameter)

        With SQLStatement
            ' A ResultsCount of 0 or below omits top and returns every matching row.
            If ResultsCount > 0 Then .Append(" top ").Append(ResultsCount).Append(" ")
            For Each Col As EnumColumns In Cols
                .Append("[").Append(GetColumnName(Col)).Append("]").Append(",")
            Next
            ' Drops the trailing comma, so Cols needs at least one entry.
            .Remove(.Length - 1, 1)
            ' The constant serial<>0 condition lets every filter begin with " and ".
            .Append(" From income where ").Append(GetColumnName(EnumColumns.serial)).Append("<>0 ")
            If Not IsNothing(Filters) Then
                For Each Crit As Criteria In Filters
                    .Append(" and [").Append(GetColumnName(Crit.ColName)).Append("]").Append(GetOperation(Crit.Operation))
                    ' Suffixing the current parameter count keeps names unique when one column is
                    ' filtered twice, for example @movedate0 and @movedate1 for a date range.
                    Dim ParmName As String = "@" & GetColumnName(Crit.ColName) & ListParm.Count
                    Select Case Crit.DataType
                        Case EnumDataType.Txt
                            ' Text values are bound as strings. With Like_, the caller must put
                            ' any wildcards into KeyValue.
                            ListParm.Add(New SqlParameter(ParmName, Crit.KeyValue.ToString))
                            .Append(ParmName)
                        Case EnumDataType.Int, EnumDataType.Dec
                            ListParm.Add(New SqlParameter(ParmName, Crit.KeyValue))
                            .Append(ParmName)
                        Case EnumDataType.Criteria

                        Case Else
                            ListParm.Add(New SqlParameter(ParmName, Crit.KeyValue))
                            .Append(ParmName)
                    End Select
                Next
            End If
            If Not IsNothing(SortColumns) Then
                If SortColumns.Count > 0 Then
                    .Append(" order by ")
                    For Each Col As SortColumn In SortColumns
                        ' IIf returns Object, which StringBuilder.Append renders as the chosen
                        ' text.
                        .Append("[").Append(GetColumnName(Col.Column)).Append("]").Append(IIf(Col.IsDesc, " desc", "")).Append(",")
                    Next
                    .Remove(.Length - 1, 1)
                End If
            End If
        End With
        Dim DT As New DataTable("d")
        Using CN As New SqlConnection(ConnStr), SQLCmd As New SqlCommand(SQLStatement.ToString, CN)
            SQLStatement = Nothing
            ' The parameters are moved onto the command before the fill. SqlDataAdapter.Fill opens
            ' and closes the connection itself.
            If ListParm.Count > 0 Then
                For Each Parm As SqlParameter In ListParm
                    SQLCmd.Parameters.Add(Parm)
                Next
                ListParm.Clear()
            End If
            ListParm = Nothing 
            Using SQLDA As New SqlDataAdapter(SQLCmd)
                Try
                    SQLDA.Fill(DT)
                Catch ex As Exception
                    LogError(ex.ToString & ":: @ItypeAccount.GetIncomeTransactionsDataTable")
                End Try
            End Using
        End Using
        Return DT
    End Function

    ''' <summary>
    ''' Without a matching row, the returned object keeps its defaults with serial 0. On any
    ''' exception it is Nothing, including a DBNull column that cannot convert to its field type.
    ''' </summary>
    Public Function GetIncomeRecordDataObj(ByVal serial As Integer, Optional ByVal UpdateInternalObj As Boolean = True) As ObjIncomeRecord
        Dim ObjIncomeRecord_ As New ObjIncomeRecord
        Using CN As New SqlConnection(ConnStr), SQLCmd As New SqlCommand("select * from [Income] where [" & GetColumnName(EnumColumns.serial) & "]=@serial", CN)
            SQLCmd.Parameters.AddWithValue("@serial", serial)
            Try
                CN.Open()
                Dim Reader As SqlDataReader = SQLCmd.ExecuteReader
                ' Only the first row is read. Serial is the lookup key, so at most one row is
                ' expected.
                If Reader.Read Then
                    ObjIncomeRecord_.serial = serial
                    ObjIncomeRecord_.movedate = Reader(GetColumnName(EnumColumns.movedate))
                    ObjIncomeRecord_.itype = Reader(GetColumnName(EnumColumns.itype))
                    ObjIncomeRecord_.movetext = Reader(GetColumnName(EnumColumns.movetext))
                    ObjIncomeRecord_.safemove = Reader(GetColumnName(EnumColumns.safemove))
                    ObjIncomeRecord_.guard = Reader(GetColumnName(EnumColumns.guard))
                    ObjIncomeRecord_.bankmove = Reader(GetColumnName(EnumColumns.bankmove))
                    ObjIncomeRecord_.amount = Reader(GetColumnName(EnumColumns.amount))
                    ObjIncomeRecord_.coin = Reader(GetColumnName(EnumColumns.coin))
                    ObjIncomeRecord_.coinrate = Reader(GetColumnName(EnumColumns.coinrate))
                    ObjIncomeRecord_.cc = Reader(GetColumnName(EnumColumns.cc))
                    ObjIncomeRecord_.activity = Reader(GetColumnName(EnumColumns.activity))
                    ObjIncomeRecord_.servernow = Reader(GetColumnName(EnumColumns.servernow))
                    ObjIncomeRecord_.adjustment = Reader(GetColumnName(EnumColumns.adjustment))
                End If
                Reader.Close()
                Reader = Nothing
                CN.Close()
            Catch ex As Exception
                LogError(ex.ToString & " :: ItypeAccount.GetIncomeRecordDataObj") : ObjIncomeRecord_ = Nothing
            End Try
        End Using
        If UpdateInternalObj Then GetIncomeRecordDataObj = ObjIncomeRecord_
        Return ObjIncomeRecord_
    End Function


#Region "Reports"
    ''' <summary>
    ''' BETWEEN includes both ends, so a day given as FromDate or ToDate is counted in full. Dates
    ''' are integers, as stored in movedate.
    ''' </summary>
    Public Function GetAllIncomeSummaryReport(FromDate As Integer, ToDate As Integer, Optional ByVal Branch As Integer = 0) As DataTable
        Dim DT As New DataTable("d")
        Using CN As New SqlConnection(DB.ExposeDbCnString(1234))
            Try
                Dim ExtraCond As String = ""
                ' A nonzero Branch limits the sum to itypes whose itypes row carries that branch.
                ' A Branch of 0 sums every itype.
                If Branch <> 0 Then ExtraCond &= " and itype in (select serial from itypes where branch=@branch)"
                Using SQLCmd As New SqlCommand("Select itype,sum(income.amount) as b from income" & _
                                                     " where movedate between @startx and @endx " & ExtraCond & _
                                                     " group by itype", CN)
                    With SQLCmd.Parameters
                        .AddWithValue("@startx", FromDate)
                        .AddWithValue("@endx", ToDate)
                        If Branch <> 0 Then .AddWithValue("@branch", Branch)
                    End With
                    Dim SQLDa As New SqlDataAdapter(SQLCmd)
                    SQLDa.Fill(DT)
                End Using
            Catch ex As Exception
                LogError(ex.ToString)
            End Try
        End Using
        Return DT
    End Function
#End Region

    ''' <summary>
    ''' The symbol operators need no spaces beside a bracketed column and a parameter name. like is
    ''' padded so it stays a separate word.
    ''' </summary>
    Protected Shared Function GetOperation(ByVal Operation As EnumOperation) As String
        Select Case Operation
            Case EnumOperation.Equal
                Return "="
            Case EnumOperation.LessThan
                Return "<"
            Case EnumOperation.LessThanAndEqual
                Return "<="
            Case EnumOperation.GreaterThan
                Return ">"
            Case EnumOperation.GreaterThanAndEqual
                Return ">="
            Case EnumOperation.NotEqual
                Return "<>"
            Case EnumOperation.Like_
                Return " like "
            Case Else
                Return ""
        End Select
    End Function
#Region " IDisposable Support "
    ''' <summary>
    ''' Records that Dispose has run, so a repeated call changes nothing further.
    ''' </summary>
    Private disposedValue As Boolean = False ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' The instance holds only a serial and a connection string, so there is no resource to
        ' release here.
        If Not Me.disposedValue Then
            If disposing Then
            End If

        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Do not change or add Overridable to these methods.
    ' Put cleanup code in Dispose(ByVal disposing As Boolean).
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Suppressing finalisation follows the standard dispose pattern; the class declares no
        ' finaliser in this code.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#End Region
End Class
