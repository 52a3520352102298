' Reads and writes RentalContracts rows, each row held in a RentalContractInfo and each column
' named through EnumColumns and GetColumnName. Single rows are loaded by LoadItem, written whole
' by SaveData, or read and written one column at a time by the indexed properties, which share the
' cache DataObj. Lists come from GetDataTable, whose select text is built from column lists,
' Criteria filters via Getfilters, SortColumn lists via GetSortQuery, grouping and optional
' row-number paging. Writing methods either open a connection of their own or join a caller's
' SqlTransaction, and the batch methods open and commit their own transaction when given none.
Imports System.Text
Imports System.Data.SqlClient

Partial Public Class RentalContracts_DAO
    Inherits SoftexDAO
    Implements IDisposable
    ''' <summary>
    ''' Cache shared by all per-field properties. While it holds the Serial a property getter is
    ''' given, the getter returns its field from here, so one instance caches one contract at a
    ''' time. LoadItem replaces it, and the property setters update it when it holds their Serial.
    ''' </summary>
    Private DataObj As RentalContractInfo = Nothing

    ''' <summary>
    ''' Result of DeleteItem. Error_ is 0, so an enum variable set to Nothing already reads as
    ''' Error_ until it is set to Success.
    ''' </summary>
    Public Enum EnumDeleteRentalContract
        Error_ = 0
        Success = 1
    End Enum

    ''' <summary>
    ''' Both arguments go unchanged to the base constructor; no connection is opened until a method
    ''' runs.
    ''' </summary>
    Public Sub New(ByVal _ConStr As String, ByVal _DBName As String)
        MyBase.New(_ConStr, _DBName)
    End Sub

    ''' <summary>
    ''' One row of RentalContracts, one public field per column. LoadItem and GetListDataObj leave a
    ''' field at its default when the column is NULL or not read, so a NULL string column reads back
    ''' as "" and a NULL number as 0.
    ''' </summary>
    Public Class RentalContractInfo
        ''' <summary>
        ''' Row key. LoadItem sets it from its argument, and every property getter and setter
        ''' compares it with the Serial it is given to decide whether the cache holds that row.
        ''' </summary>
        Public Serial As Integer 
        Public Code As String = ""
        Public Fromdate As Integer 
        Public Fromtime As Integer 
        Public Todate As Integer 
        Public Totime As Integer 
        Public Client As Integer 
        Public Maxhours As Integer 
        Public Maxkm As Integer 
        Public Sidetype As Integer 
        Public Sidecode As Integer 
        Public Scode As Integer 
        ''' <summary>
        ''' Read by LoadItem and GetListDataObj and set by GetObject, but not among the columns
        ''' SaveData writes; only the Servernow property setter, or UpdateDataTable when it is
        ''' listed in Columns, writes this column.
        ''' </summary>
        Public Servernow As Date 
        Public Remarks As String = ""
        Public Startlocation As String = ""
        Public Endlocation As String = ""
        Public Fromworker As Integer 
        Public Toworker As Integer 
        Public Startkm As Integer 
        Public Endkm As Integer 
        Public ContractStatus As Integer 
        Public Document As Integer 
        Public Itemcode As Integer 
        ''' <summary>
        ''' The only Decimal field; LoadItem and GetListDataObj convert it with CDec, while the
        ''' other numeric fields go through CInt.
        ''' </summary>
        Public Amount As Decimal 
        Public Coin As Integer 
    End Class

    ''' <summary>
    ''' One filter condition for Getfilters. ColName, Operation and DataType give the column, the
    ''' operator and how KeyValue is written; ConditionType joins it to the text before it, and
    ''' Position adds an opening or closing bracket, so a group runs from the OpenBracket condition
    ''' to the CloseBracket one.
    ''' </summary>
    Public Class Criteria
        Public ColName As EnumColumns 
        Public DataType As EnumDataType
        ''' <summary>
        ''' The value compared against. Its expected type follows DataType: a RangeInfo for
        ''' RangeValues, a value CInt accepts for Int, text for Txt, and for ListOfInteger whatever
        ''' GetSerialsStrFromList takes.
        ''' </summary>
        Public KeyValue As Object = New Object()
        Public Operation As EnumOperation
        Public ConditionType As EnumCondition_And_Or
        Public Position As EnumConditionPosition
        ''' <summary>
        ''' Matters only for a Txt condition whose Operation is Contains, where GetSearchQuery joins
        ''' the search words with " And " or " Or " according to it.
        ''' </summary>
        Public ContainsType As EnumCondition_And_Or

        ''' <summary>
        ''' For filling the public fields one by one; ConditionType, Position and ContainsType then
        ''' hold their enum's value 0 rather than the defaults the other constructor applies.
        ''' </summary>
        Public Sub New()

        End Sub
        ''' <summary>
        ''' The defaults join the condition with And_, add no bracket and search Contains words with
        ''' And_. Example: New Criteria(EnumColumns.Client, EnumDataType.Int, 5, op) later becomes "
        ''' and Client", then the operator text from GetOperation, then "5".
        ''' </summary>
        Public Sub New(ByVal Column As EnumColumns, ByVal DataType_ As EnumDataType, ByVal Value As Object, ByVal Operation_ As EnumOperation, Optional ByVal CondType As EnumCondition_And_Or = EnumCondition_And_Or.And_, Optional ByVal ConditionPosition As EnumConditionPosition = EnumConditionPosition.NoBrackets, Optional ByVal ContainsSearchType As EnumCondition_And_Or = EnumCondition_And_Or.And_)
            Me.ColName = Column
            Me.DataType = DataType_
            Me.KeyValue = Value
            Me.Operation = Operation_
            Me.ConditionType = CondType
            Me.Position = ConditionPosition
            Me.ContainsType = ContainsSearchType
        End Sub
    End Class

    ''' <summary>
    ''' One order by entry for GetSortQuery; IsDesc adds " desc" after the bracketed column name,
    ''' and entries keep their list order.
    ''' </summary>
    Public Class SortColumn
        Public Column As EnumColumns 
        Public IsDesc As Boolean = False
        Public Sub New(ByVal Col As EnumColumns, Optional ByVal IsDescending As Boolean = False)
            Me.Column = Col
            Me.IsDesc = IsDescending
        End Sub
    End Class

    ''' <summary>
    ''' Column identifiers used everywhere instead of literal names; GetColumnName turns each into
    ''' its table column. GetDataTable also looks for the member named Serial by its text when it
    ''' needs a default row order for paging.
    ''' </summary>
    Public Enum EnumColumns
        Serial
        Code
        Fromdate
        Fromtime
        Todate
        Totime
        Client
        Maxhours
        Maxkm
        Sidetype
        Sidecode
        Scode
        Servernow
        Remarks
        Startlocation
        Endlocation
        Fromworker
        Toworker
        Startkm
        Endkm
        ContractStatus
        Document
        Itemcode
        Amount
        Coin
        ''' <summary>
        ''' Not a table column: GetColumnName gives "" for it, Getfilters then writes no column name
        ''' for the condition, and GetListDataObj has no Case for it.
        ''' </summary>
        NoColumnName
    End Enum

    ''' <summary>
    ''' Reads one row by Serial into a new RentalContractInfo on a connection of its own; it never
    ''' joins a transaction. By default the result also replaces the cache DataObj, which is how the
    ''' property getters fill it on a miss.
    ''' </summary>
    Public Function LoadItem(ByVal Serial As Integer, Optional ByVal UpdateInternalObj As Boolean = True) As RentalContractInfo
        Dim I As New RentalContractInfo()
        Using Cn As New SqlClient.SqlConnection(ConStr)
            ' select * returns every column, and each is then read by name through GetColumnName,
            ' so the names GetColumnName returns must exist in the table or the Dr(...) lookup
            ' throws and control goes to the Catch.
            Using cm As New SqlClient.SqlCommand("select * from [RentalContracts]" & _
                                " where [" & GetColumnName(EnumColumns.Serial) & "]=@Serial", Cn)
                ' The key goes in as a parameter here, whereas the property setters write Serial
                ' into their text as digits.
                cm.Parameters.AddWithValue("@Serial", Serial)
                Try
                    Cn.Open()
                    Dim Dr As SqlDataReader = cm.ExecuteReader()
                    ' With no matching row nothing is copied, so the method returns, and by
                    ' default caches, a record whose Serial is 0 rather than the requested one. A
                    ' later getter for the same Serial then misses the cache again and reloads.
                    If Dr.Read() Then
                        ' Serial is copied from the argument rather than read from the column; the
                        ' two are equal because the where clause compared them.
                        I.Serial = Serial
                        ' Each column is copied only when it is not DBNull; a NULL leaves the
                        ' field at the default RentalContractInfo gives it, "" for strings and 0
                        ' for numbers.
                        If Not IsDBNull(Dr(GetColumnName(EnumColumns.Code))) Then I.Code = CStr(Dr(GetColumnName(EnumColumns.Code)))
                        If Not IsDBNull(Dr(GetColumnName(EnumColumns.Fromdate))) Then I.Fromdate = CInt(Dr(GetColumnName(EnumColumns.Fromdate)))
                        If Not IsDBNull(Dr(GetColumnName(EnumColumns.Fromtime))) Then I.Fromtime = CInt(Dr(GetColumnName(EnumColumns.Fromtime)))
                        If Not IsDBNull(Dr(GetColumnName(EnumColumns.Todate))) Then I.Todate = CInt(Dr(GetColumnName(EnumColumns.Todate)))
                        If Not IsDBNull(Dr(GetColumnName(EnumColumns.Totime))) Then I.Totime = CInt(Dr(GetColumnName(EnumColumns.Totime)))
                        If Not IsDBNull(Dr(GetColumnName(EnumColumns.Client))) Then I.Client = CInt(Dr(GetColumnName(EnumColumns.Client)))
                        If Not IsDBNull(Dr(GetColumnName(EnumColumns.Maxhours))) Then I.Maxhours = CInt(Dr(GetColumnName(EnumColumns.Maxhours)))
                        If Not IsDBNull(Dr(GetColumnName(EnumColumns.Maxkm))) Then I.Maxkm = CInt(Dr(GetColumnName(EnumColumns.Maxkm)))
                        If Not IsDBNull(Dr(GetColumnName(EnumColumns.Sidetype))) Then I.Sidetype = CInt(Dr(GetColumnName(EnumColumns.Sidetype)))
                        If Not IsDBNull(Dr(GetColumnName(EnumColumns.Sidecode))) Then I.Sidecode = CInt(Dr(GetColumnName(EnumColumns.Sidecode)))
                        If Not IsDBNull(Dr(GetColumnName(EnumColumns.Scode))) Then I.Scode = CInt(Dr(GetColumnName(EnumColumns.Scode)))
                        If Not IsDBNull(Dr(GetColumnName(EnumColumns.Servernow))) Then I.Servernow = CDate(Dr(GetColumnName(EnumColumns.Servernow)))
                        If Not IsDBNull(Dr(GetColumnName(EnumColumns.Remarks))) Then I.Remarks = CStr(Dr(GetColumnName(EnumColumns.Remarks)))
                        If Not IsDBNull(Dr(GetColumnName(EnumColumns.Startlocation))) Then I.Startlocation = CStr(Dr(GetColumnName(EnumColumns.Startlocation)))
                        If Not IsDBNull(Dr(GetColumnName(EnumColumns.Endlocation))) Then I.Endlocation = CStr(Dr(GetColumnName(EnumColumns.Endlocation)))
                        If Not IsDBNull(Dr(GetColumnName(EnumColumns.Fromworker))) Then I.Fromworker = CInt(Dr(GetColumnName(EnumColumns.Fromworker)))
                        If Not IsDBNull(Dr(GetColumnName(EnumColumns.Toworker))) Then I.Toworker = CInt(Dr(GetColumnName(EnumColumns.Toworker)))
                        If Not IsDBNull(Dr(GetColumnName(EnumColumns.Startkm))) Then I.Startkm = CInt(Dr(GetColumnName(EnumColumns.Startkm)))
                        If Not IsDBNull(Dr(GetColumnName(EnumColumns.Endkm))) Then I.Endkm = CInt(Dr(GetColumnName(EnumColumns.Endkm)))
                        If Not IsDBNull(Dr(GetColumnName(EnumColumns.ContractStatus))) Then I.ContractStatus = CInt(Dr(GetColumnName(EnumColumns.ContractStatus)))
                        If Not IsDBNull(Dr(GetColumnName(EnumColumns.Document))) Then I.Document = CInt(Dr(GetColumnName(EnumColumns.Document)))
                        If Not IsDBNull(Dr(GetColumnName(EnumColumns.Itemcode))) Then I.Itemcode = CInt(Dr(GetColumnName(EnumColumns.Itemcode)))
                        ' Amount goes through CDec so its decimal places are kept; the integer
                        ' columns go through CInt.
                        If Not IsDBNull(Dr(GetColumnName(EnumColumns.Amount))) Then I.Amount = CDec(Dr(GetColumnName(EnumColumns.Amount)))
                        If Not IsDBNull(Dr(GetColumnName(EnumColumns.Coin))) Then I.Coin = CInt(Dr(GetColumnName(EnumColumns.Coin)))
                    End If
                    ' The reader and connection are closed only on the success path; on failure
                    ' the Using blocks dispose the command and the connection.
                    Dr.Close()
                    Dr = Nothing
                    Cn.Close()
                Catch ex As Exception
                    ' Any failure, including an unknown column or a value that will not convert,
                    ' is handed to LogError and turns the result into Nothing; nothing is
                    ' rethrown, so callers must test for Nothing.
                    LogError(ex, " :: RentalContracts.LoadItem")
                    I = Nothing
                End Try
            End Using
        End Using
        If UpdateInternalObj Then DataObj = I
        Return I
    End Function

    ''' <summary>
    ''' Writes a whole record: Serial 0 inserts a new row, any other Serial overwrites every listed
    ''' column of that row, with all values passed as parameters. The outcome is a SaveResult
    ''' holding the saved Serial and a Result code; exceptions raised while running the statement
    ''' are logged and reported through it rather than thrown, even inside a caller's transaction.
    ''' DataObj is not touched, so a property getter for this Serial can return the old cached
    ''' values until LoadItem runs again.
    ''' </summary>
    Public Function SaveData(ByVal Serial As Integer,
                             ByVal Code As String,
                             ByVal Fromdate As Integer,
                             ByVal Fromtime As Integer,
                             ByVal Todate As Integer,
                             ByVal Totime As Integer,
                             ByVal Client As Integer,
                             ByVal Maxhours As Integer,
                             ByVal Maxkm As Integer,
                             ByVal Sidetype As Integer,
                             ByVal Sidecode As Integer,
                             ByVal Scode As Integer,
                             ByVal Remarks As String,
                             ByVal Startlocation As String,
                             ByVal Endlocation As String,
                             ByVal Fromworker As Integer,
                             ByVal Toworker As Integer,
                             ByVal Startkm As Integer,
                             ByVal Endkm As Integer,
                             ByVal ContractStatus As Integer,
                             ByVal Document As Integer,
                             ByVal Itemcode As Integer,
                             ByVal Amount As Decimal,
                             ByVal Coin As Integer,
                             Optional ByRef DBTrans As System.Data.SqlClient.SqlTransaction = Nothing) As SaveResult

        ' Each path through the Try below finishes Res exactly once, with the new or given Serial
        ' on success and 0 on failure.
        Dim Res As New SaveResult()
        Dim Cn As SqlConnection = Nothing
        Dim NewCode As Integer = 0

        ' With a caller's transaction the command runs on that transaction's connection, which is
        ' already open; this method then neither opens, closes nor disposes it. Without one it
        ' creates a connection used for this call only.
        Dim UseTrans As Boolean = False
        If IsNothing(DBTrans) Then
            Cn = New SqlConnection(ConStr)
        Else
            Cn = DBTrans.Connection
            UseTrans = True
        End If

        Dim s As New System.Text.StringBuilder
        ' Serial 0 always means insert, so no existing row is ever addressed through Serial 0.
        If Serial = 0 Then
            ' Produces "Insert Into RentalContracts ([Code],[Fromdate],...,[Coin]) Values
            ' (@Code,...,@Coin) set @newcode=@@identity". Serial and Servernow are not listed, so
            ' the insert gives them no value of its own; the trailing set copies @@identity, the
            ' last identity value created in the session, into the output parameter.
            s.Append("Insert Into RentalContracts (").Append("[").Append(GetColumnName(EnumColumns.Code)).Append("]").Append(",[").Append(GetColumnName(EnumColumns.Fromdate)).Append("]").Append(",[").Append(GetColumnName(EnumColumns.Fromtime)).Append("]").Append(",[").Append(GetColumnName(EnumColumns.Todate)).Append("]").Append(",[").Append(GetColumnName(EnumColumns.Totime)).Append("]").Append(",[").Append(GetColumnName(EnumColumns.Client)).Append("]").Append(",[").Append(GetColumnName(EnumColumns.Maxhours)).Append("]").Append(",[").Append(GetColumnName(EnumColumns.Maxkm)).Append("]").Append(",[").Append(GetColumnName(EnumColumns.Sidetype)).Append("]").Append(",[").Append(GetColumnName(EnumColumns.Sidecode)).Append("]").Append(",[").Append(GetColumnName(EnumColumns.Scode)).Append("]").Append(",[").Append(GetColumnName(EnumColumns.Remarks)).Append("]").Append(",[").Append(GetColumnName(EnumColumns.Startlocation)).Append("]").Append(",[").Append(GetColumnName(EnumColumns.Endlocation)).Append("]").Append(",[").Append(GetColumnName(EnumColumns.Fromworker)).Append("]").Append(",[").Append(GetColumnName(EnumColumns.Toworker)).Append("]").Append(",[").Append(GetColumnName(EnumColumns.Startkm)).Append("]").Append(",[").Append(GetColumnName(EnumColumns.Endkm)).Append("]").Append(",[").Append(GetColumnName(EnumColumns.ContractStatus)).Append("]").Append(",[").Append(GetColumnName(EnumColumns.Document)).Append("]").Append(",[").Append(GetColumnName(EnumColumns.Itemcode)).Append("]").Append(",[").Append(GetColumnName(EnumColumns.Amount)).Append("]").Append(",[").Append(GetColumnName(EnumColumns.Coin)).Append("]").Append(") Values ").Append("(@Code,@Fromdate,@Fromtime,@Todate,@Totime,@Client,@Maxhours,@Maxkm,@Sidetype,@Sidecode,@Scode,@Remarks,@Startlocation,@Endlocation,@Fromworker,@Toworker,@Startkm,@Endkm,@ContractStatus,@Document,@Itemcode,@Amount,@Coin) set @newcode=@@identity")
        Else
            ' Every column except Serial and Servernow is overwritten, so a caller changing one
            ' field must still pass the current values of all the others; the per-column
            ' properties write a single column instead. The row is chosen by "where
            ' Serial=@Serial".
            s.Append("UPDATE RentalContracts SET ").Append("[").Append(GetColumnName(EnumColumns.Code)).Append("]").Append("= @Code,[").Append(GetColumnName(EnumColumns.Fromdate)).Append("]").Append("= @Fromdate,[").Append(GetColumnName(EnumColumns.Fromtime)).Append("]").Append("= @Fromtime,[").Append(GetColumnName(EnumColumns.Todate)).Append("]").Append("= @Todate,[").Append(GetColumnName(EnumColumns.Totime)).Append("]").Append("= @Totime,[").Append(GetColumnName(EnumColumns.Client)).Append("]").Append("= @Client,[").Append(GetColumnName(EnumColumns.Maxhours)).Append("]").Append("= @Maxhours,[").Append(GetColumnName(EnumColumns.Maxkm)).Append("]").Append("= @Maxkm,[").Append(GetColumnName(EnumColumns.Sidetype)).Append("]").Append("= @Sidetype,[").Append(GetColumnName(EnumColumns.Sidecode)).Append("]").Append("= @Sidecode,[").Append(GetColumnName(EnumColumns.Scode)).Append("]").Append("= @Scode,[").Append(GetColumnName(EnumColumns.Remarks)).Append("]").Append("= @Remarks,[").Append(GetColumnName(EnumColumns.Startlocation)).Append("]").Append("= @Startlocation,[").Append(GetColumnName(EnumColumns.Endlocation)).Append("]").Append("= @Endlocation,[").Append(GetColumnName(EnumColumns.Fromworker)).Append("]").Append("= @Fromworker,[").Append(GetColumnName(EnumColumns.Toworker)).Append("]").Append("= @Toworker,[").Append(GetColumnName(EnumColumns.Startkm)).Append("]").Append("= @Startkm,[").Append(GetColumnName(EnumColumns.Endkm)).Append("]").Append("= @Endkm,[").Append(GetColumnName(EnumColumns.ContractStatus)).Append("]").Append("= @ContractStatus,[").Append(GetColumnName(EnumColumns.Document)).Append("]").Append("= @Document,[").Append(GetColumnName(EnumColumns.Itemcode)).Append("]").Append("= @Itemcode,[").Append(GetColumnName(EnumColumns.Amount)).Append("]").Append("= @Amount,[").Append(GetColumnName(EnumColumns.Coin)).Append("]").Append("= @Coin where Serial=@Serial")
        End If

        Using Cm As New SqlClient.SqlCommand(s.ToString, Cn)
            s = Nothing
            Cm.CommandType = CommandType.Text
            With Cm.Parameters
                ' @Serial is added in both modes even though the insert text never uses it. The
                ' parameter names built here must equal the @ names written literally in the texts
                ' above, which holds because GetColumnName returns exactly the enum member names.
                .AddWithValue("@" & GetColumnName(EnumColumns.Serial), Serial)
                .AddWithValue("@" & GetColumnName(EnumColumns.Code), Code)
                .AddWithValue("@" & GetColumnName(EnumColumns.Fromdate), Fromdate)
                .AddWithValue("@" & GetColumnName(EnumColumns.Fromtime), Fromtime)
                .AddWithValue("@" & GetColumnName(EnumColumns.Todate), Todate)
                .AddWithValue("@" & GetColumnName(EnumColumns.Totime), Totime)
                .AddWithValue("@" & GetColumnName(EnumColumns.Client), Client)
                .AddWithValue("@" & GetColumnName(EnumColumns.Maxhours), Maxhours)
                .AddWithValue("@" & GetColumnName(EnumColumns.Maxkm), Maxkm)
                .AddWithValue("@" & GetColumnName(EnumColumns.Sidetype), Sidetype)
                .AddWithValue("@" & GetColumnName(EnumColumns.Sidecode), Sidecode)
                .AddWithValue("@" & GetColumnName(EnumColumns.Scode), Scode)
                .AddWithValue("@" & GetColumnName(EnumColumns.Remarks), Remarks)
                .AddWithValue("@" & GetColumnName(EnumColumns.Startlocation), Startlocation)
                .AddWithValue("@" & GetColumnName(EnumColumns.Endlocation), Endlocation)
                .AddWithValue("@" & GetColumnName(EnumColumns.Fromworker), Fromworker)
                .AddWithValue("@" & GetColumnName(EnumColumns.Toworker), Toworker)
                .AddWithValue("@" & GetColumnName(EnumColumns.Startkm), Startkm)
                .AddWithValue("@" & GetColumnName(EnumColumns.Endkm), Endkm)
                .AddWithValue("@" & GetColumnName(EnumColumns.ContractStatus), ContractStatus)
                .AddWithValue("@" & GetColumnName(EnumColumns.Document), Document)
                .AddWithValue("@" & GetColumnName(EnumColumns.Itemcode), Itemcode)
                ' AddWithValue infers each SQL type from the .NET type of the argument, so Amount
                ' is sent as decimal, the Integer arguments as int and the strings as nvarchar.
                .AddWithValue("@" & GetColumnName(EnumColumns.Amount), Amount)
                .AddWithValue("@" & GetColumnName(EnumColumns.Coin), Coin)

                ' The output parameter is added for updates too, where the statement never sets it
                ' and it is not read.
                .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output
            End With
            ' Enlisting is required: SqlClient refuses to run a command on a connection that has a
            ' pending local transaction unless the command carries that transaction.
            If UseTrans Then Cm.Transaction = DBTrans
            Try
                ' Opening inside the Try means a failed open is reported as Error_ in the same way
                ' as a failed statement.
                If Not UseTrans Then Cn.Open()
                Cm.ExecuteNonQuery()
                ' Only inserts read the output. Example: if the new row gets identity 57, Serial
                ' becomes 57 and the result carries 57; an update reports the Serial it was given.
                If Serial = 0 Then Serial = CInt(Cm.Parameters.Item("@newcode").Value)
                If Not UseTrans Then Cn.Close()
                Res.Finish(Serial, Result.Success, "")
            Catch ex As SqlException
                LogError(ex, " ::RentalContracts.SaveData")
                ' SQL Server error 2601 is the duplicate-key error of a unique index and is
                ' reported as SavedBefore; every other SQL error becomes Error_. Both report
                ' Serial 0.
                If ex.Number = 2601 Then
                    Res.Finish(0, Result.SavedBefore, "")
                Else
                    Res.Finish(0, Result.Error_, "")
                End If
            Catch ex As Exception
                LogError(ex, " ::RentalContracts.SaveData")
                Res.Finish(0, Result.Error_, "")
            Finally
                ' Only the connection this method created is disposed; a transaction's connection
                ' stays open for the caller.
                If Not UseTrans Then Cn.Dispose()
            End Try
        End Using
        Return Res
    End Function

    ''' <summary>
    ''' Deletes the row with the given Serial. Without a transaction it uses a connection of its own
    ''' and reports failure as Error_; inside a caller's transaction it logs and then throws a new
    ''' Exception instead, which is what lets DeleteSomeItems and UpdateDataTable reach their
    ''' rollback code.
    ''' </summary>
    Public Function DeleteItem(ByVal Serial As Integer, Optional ByRef DBTrans As SqlTransaction = Nothing) As EnumDeleteRentalContract
        Dim Res As EnumDeleteRentalContract = Nothing
        Dim Cn As SqlClient.SqlConnection = Nothing
        Dim UseTrans As Boolean = False
        If IsNothing(DBTrans) Then
            Cn = New SqlClient.SqlConnection(ConStr)
        Else
            Cn = DBTrans.Connection
            UseTrans = True
        End If
        Using Cm As New SqlClient.SqlCommand("DELETE FROM RentalContracts WHERE Serial=@Serial", Cn)
            Cm.CommandType = CommandType.Text
            With Cm.Parameters
                .AddWithValue("@Serial", Serial)
            End With
            Try
                ' One line covers both modes: enlist in the caller's transaction, or open the
                ' private connection.
                If UseTrans Then Cm.Transaction = DBTrans Else Cn.Open()
                ' The affected-row count is discarded, so a Serial that matches no row still gives
                ' Success.
                Cm.ExecuteNonQuery()
                If Not UseTrans Then Cn.Close()
                Res = EnumDeleteRentalContract.Success
            Catch ex As Exception
                LogError(ex, " ::RentalContracts.DeleteItem")
                ' The thrown Exception carries no message and no inner exception; the details are
                ' only in the exception handed to LogError.
                If UseTrans Then Throw New Exception
                Res = EnumDeleteRentalContract.Error_
            Finally
                ' Disposed in Finally so the private connection is released whether the delete
                ' succeeded or not.
                If Not UseTrans Then Cn.Dispose()
            End Try
        End Using
        Return Res
    End Function

    ''' <summary>
    ''' Deletes a list of Serials as one unit. Without a transaction, one is opened here, committed
    ''' only after every delete succeeded and rolled back on the first failure, so either all listed
    ''' rows go or none does. With a caller's transaction each delete joins it, and a failure is
    ''' rethrown without any rollback here. An empty list commits an empty transaction and returns
    ''' True.
    ''' </summary>
    Public Function DeleteSomeItems(ByVal Serials As List(Of Integer), Optional ByRef DBTrans As System.Data.SqlClient.SqlTransaction = Nothing) As Boolean
        Dim ResultValue As Boolean = False
        Dim Cn As SqlClient.SqlConnection = Nothing
        Dim UseTrans As Boolean = False
        If IsNothing(DBTrans) Then
            Cn = New SqlClient.SqlConnection(ConStr)
        Else
            Cn = DBTrans.Connection
            UseTrans = True
        End If
        Try
            If Not UseTrans Then
                ' The connection has to be open before BeginTransaction can be called on it.
                Cn.Open()
                ' DBTrans is ByRef, so a variable the caller passed in as Nothing holds this
                ' transaction during the call. It is set back to Nothing once committed or rolled
                ' back.
                DBTrans = Cn.BeginTransaction()
            End If
            For Each ID As Integer In Serials
                ' Each DeleteItem sees a non-Nothing DBTrans and so runs in transaction mode,
                ' where a failure throws; the Success test is a second guard, and both routes land
                ' in the Catch.
                If DeleteItem(ID, DBTrans) <> EnumDeleteRentalContract.Success Then Throw New Exception
            Next
            If Not UseTrans Then
                ' Commit comes before Close, since closing a connection with a pending transaction
                ' rolls that transaction back.
                DBTrans.Commit()
                DBTrans = Nothing
                Cn.Close()
            End If
            ResultValue = True
        Catch ex As Exception
            LogError(ex, " ::RentalContracts.DeleteSomeItems")
            ResultValue = False
            ' Inside a caller's transaction, rollback is left to the caller, and the new Exception
            ' carries no detail.
            If UseTrans Then Throw New Exception
            ' DBTrans can still be Nothing here when Open or BeginTransaction itself failed, hence
            ' the test before Rollback.
            If Not IsNothing(DBTrans) Then DBTrans.Rollback()
            DBTrans = Nothing
            Cn.Dispose()
        End Try
        Return ResultValue
    End Function

    ''' <summary>
    ''' Deletes every row the filters select: it first reads only the Serial column through
    ''' GetDataTable, with the same transaction, then hands the Serials to the list overload, so the
    ''' deletes are all-or-nothing as described there. Without DBTrans the read and the deletes run
    ''' on separate connections, so rows that start matching in between are not deleted. Filters
    ''' that match nothing yield an empty list and True.
    ''' </summary>
    Public Function DeleteSomeItems(ByVal Filters As List(Of Criteria), Optional ByRef DBTrans As System.Data.SqlClient.SqlTransaction = Nothing) As Boolean
        Dim Res As Boolean = False
        ' Only Serial is selected, which is all the list overload needs.
        Dim ColsList As New List(Of EnumColumns)
        ColsList.Add(EnumColumns.Serial)
        Dim Results As New List(Of Integer)
        ' No paging, top, sorting or grouping is passed, so every matching row is included;
        ' Serial<>0 is always part of the where clause, so a row with Serial 0 is never deleted
        ' this way.
        Dim Ds As DataSet = GetDataTable(ColsList, Filters, , , , , , DBTrans)
        ' When the query failed outside a transaction, GetDataTable has logged the error and the
        ' DataSet may have no tables; that is reported as False without deleting anything. Inside
        ' a transaction GetDataTable throws instead, and that exception passes through.
        If Ds.Tables.Count = 0 Then Return False
        For Each Row As DataRow In Ds.Tables(0).Rows
            ' The cell is read by the column name GetColumnName gives for Serial and stored as
            ' Integer through an implicit conversion.
            Results.Add(Row(GetColumnName(EnumColumns.Serial)))
        Next
        If DeleteSomeItems(Results, DBTrans) Then Res = True
        Return Res
    End Function

    ''' <summary>
    ''' Builds and runs one select over RentalContracts and returns the results in a DataSet whose
    ''' tables are named d0, d1 and so on. Cols are the selected columns in order; Filters become a
    ''' parameterised where text after Serial&lt;&gt;0; ResultsCount above 0 adds top; SortColumns
    ''' and RandomResults become the order by; GroupBy adds a group by. When RowNumber is enabled
    ''' the query pages instead and returns two tables: the rows of the page and a single RowsCount
    ''' total.
    ''' </summary>
    Public Function GetDataTable(ByVal Cols As List(Of EnumColumns), _
                                 ByVal Filters As List(Of Criteria), _
                                 Optional ByVal RowNumber As RangeInfo = Nothing, _
                                 Optional ByVal ResultsCount As Integer = 0, _
                                 Optional ByVal SortColumns As List(Of SortColumn) = Nothing, _
                                 Optional ByVal RandomResults As Boolean = False, _
                                 Optional ByVal GroupBy As List(Of EnumColumns) = Nothing, _
                                 Optional ByRef DBTrans As  SqlTransaction = Nothing) As DataSet

        ' PList collects the filter parameters Getfilters creates; they are moved onto the command
        ' below.
        Dim s As New StringBuilder
        Dim PList As New List(Of SqlParameter)
        Dim IsPaging As Boolean = False
        ' RowNumber Nothing or disabled means no paging; the nested If avoids reading Enable on
        ' Nothing.
        If Not IsNothing(RowNumber) Then If RowNumber.Enable Then IsPaging = True

        With s
            If IsPaging Then
                ' Paging wraps the select in a common table expression named tbl so the row number
                ' can be filtered on in the outer select.
                .Append("with tbl as (select ")
            Else
                .Append("select ")
                ' Without paging, top applies directly to this select; e.g. ResultsCount 10 gives
                ' "select  top 10 ". With paging it goes on the outer select instead.
                If ResultsCount > 0 Then .Append(" top ").Append(ResultsCount).Append(" ")
            End If

            ' Each column is followed by a comma: without paging the last comma is removed below,
            ' with paging the row-number expression follows it. Names are written without
            ' brackets. Cols needs at least one entry, since the select list is built only from
            ' it.
            For Each Col As EnumColumns In Cols
                .Append(GetColumnName(Col)).Append(",")
            Next

            If IsPaging Then
                ' Row_number needs an order; it comes from SortColumns when there are any,
                ' otherwise from serial or from the first selected column.
                .Append("Row_number() over ( order by ")
                Dim SortType As Boolean = True
                If Not IsNothing(SortColumns) Then
                    If SortColumns.Count > 0 Then
                        ' GetSortQuery's text begins with " order by ", which is cut off because
                        ' "order by " was already written. Example: Code descending gives
                        ' "Row_number() over ( order by [Code] desc". RandomResults adds
                        ' ",newid()" here only when sort columns exist; with none it has no effect
                        ' on paging.
                        .Append(GetSortQuery(SortColumns, RandomResults).Substring(" order by ".Length))
                    Else
                        SortType = False
                    End If
                Else
                    SortType = False
                End If
                ' Without sort columns the rows are numbered by serial. EnumColumns has a Serial
                ' member, so this loop finds it and the Cols(0) branch is reached only when a group
                ' by leaves serial out.
                If Not SortType Then
                    Dim _EnumArr As String() = [Enum].GetNames(GetType(EnumColumns))
                    For iCount As Integer = 0 To _EnumArr.Length - 1
                        If _EnumArr(iCount).ToLower = "serial" AndAlso (IsNothing(GroupBy) OrElse GroupBy.Count = 0 OrElse GroupBy.Contains(EnumColumns.Serial)) Then
                            .Append("serial")
                            SortType = True
                            Exit For
                        End If
                    Next
                    If Not SortType Then
                        ' Used only when GroupBy leaves out Serial: the first selected column,
                        ' which in a grouped query must itself be grouped for SQL Server to accept
                        ' the window order.
                        .Append(GetColumnName(Cols(0)))
                    End If
                End If
                ' The alias RowNumber is what the outer select filters and sorts on.
                .Append(") as 'RowNumber'")
            Else
                ' Non-paging path: drop the trailing comma left by the column loop.
                .Remove(.Length - 1, 1)
            End If

            ' Serial<>0 is always present, so each filter from Getfilters starts with its own "
            ' and " or " or " joiner. Example without paging or filters: Cols {Serial, Code} with
            ' ResultsCount 10 give "select  top 10 Serial,Code From [RentalContracts] where
            ' Serial<>0 ".
            .Append(" From [RentalContracts] where ").Append(GetColumnName(EnumColumns.Serial)).Append("<>0 ")
            .Append(Getfilters(Filters, PList))

            ' Group by lists its columns unbracketed and comma-separated, dropping the last comma;
            ' a Nothing or empty list adds nothing.
            If Not IsNothing(GroupBy) Then
                If GroupBy.Count > 0 Then
                    .Append(" Group by ")
                    For Each Col As EnumColumns In GroupBy
                        .Append(GetColumnName(Col)).Append(",")
                    Next
                    .Remove(.Length - 1, 1)
                End If
            End If

            If Not IsPaging Then
                ' Without paging the order by goes last; GetSortQuery returns "" when there are no
                ' sort columns and no random order.
                .Append(GetSortQuery(SortColumns, RandomResults))
            Else
                ' Closes tbl and starts the outer select. SubQ captures all text so far, ending in
                ' ")select ", so the count statement below repeats the same common table
                ' expression.
                .Append(")select ")
                Dim SubQ As String = .ToString
                ' top limits the outer select, which already keeps only the requested RowNumber
                ' range.
                If ResultsCount > 0 Then .Append(" top ").Append(ResultsCount)
                .Append(" * from tbl")
                If RowNumber.Enable Then
                    ' The bounds are written into the text as digits after CInt. Example:
                    ' FromValue 11 and ToValue 20 keep RowNumber 11 through 20 inclusive. The If
                    ' always holds here, since paging requires Enable.
                    .Append(" where RowNumber between ").Append(CInt(RowNumber.FromValue)).Append(" and ").Append(CInt(RowNumber.ToValue))
                End If
                .Append(" order by RowNumber")
                ' A second statement after the semicolon repeats the common table expression and
                ' counts all its rows regardless of the range, giving the total as RowsCount in
                ' the second result table.
                .Append(";").Append(SubQ).Append(" count(*) as RowsCount").Append(" from tbl")

                SubQ = Nothing
            End If

        End With

        Dim Ds As New DataSet("D")
        Dim Cn As SqlClient.SqlConnection = Nothing
        ' A caller's transaction supplies the connection; the command is then enlisted in it
        ' below.
        If IsNothing(DBTrans) Then
            Cn = New SqlClient.SqlConnection(ConStr)
        Else
            Cn = DBTrans.Connection
        End If
        Using Cm As New SqlClient.SqlCommand(s.ToString, Cn)
            s = Nothing
            ' The SqlParameter objects built by Getfilters are moved onto this command; a
            ' SqlParameter can belong to only one collection, and clearing PList leaves them held
            ' by the command alone.
            If PList.Count > 0 Then
                For Each Par As SqlParameter In PList
                    Cm.Parameters.Add(Par)
                Next
                PList.Clear()
            End If
            PList = Nothing
            ' Enlisting is needed because SqlClient refuses commands on a connection with a
            ' pending transaction unless they carry it.
            If Not IsNothing(DBTrans) Then Cm.Transaction = DBTrans

            Using Da As New SqlClient.SqlDataAdapter(Cm)
                Try
                    ' Fill opens a closed connection itself and closes it again afterwards, so the
                    ' private connection is never opened explicitly; a transaction's connection is
                    ' already open and stays open. Each select in the text yields one table.
                    Da.Fill(Ds)
                    For iCount As Integer = 0 To Ds.Tables.Count - 1
                        ' Tables are renamed by position, so with paging d0 holds the page and d1
                        ' the RowsCount.
                        Ds.Tables(iCount).TableName = "d" & CStr(iCount)
                    Next

                Catch ex As Exception
                    LogError(ex, " ::RentalContracts.GetDataTable")
                    ' Outside a transaction the error is only logged and the returned DataSet may
                    ' have no tables; inside one it is rethrown as a new Exception whose message
                    ' is the full text of the original.
                    If Not IsNothing(DBTrans) Then Throw New Exception(ex.ToString)
                End Try
            End Using
        End Using
        Return Ds
    End Function


    ''' <summary>
    ''' Writes the pending changes of a DataTable back to RentalContracts in one transaction: Added
    ''' rows are inserted, Modified rows updated by PrimaryColumn, Deleted rows removed through
    ''' DeleteItem, and rows in any other state skipped. Only the listed Columns are written, and
    ''' each needs a column of the same name in the table. AcceptChanges is not called, so row
    ''' states stay as they were. Transactions follow DeleteSomeItems: a private one committed at
    ''' the end or rolled back on the first failure, or a caller's one with failures rethrown.
    ''' </summary>
    Public Function UpdateDataTable(ByRef Tablex As DataTable,
        ByVal Columns As List(Of EnumColumns),
        ByVal PrimaryColumn As EnumColumns,
         Optional ByRef DBTrans As  SqlTransaction = Nothing) As Boolean

        ' Both statement templates are built once from Columns and reused for every row. Example:
        ' Columns {Code, Amount} with PrimaryColumn Serial give "Insert Into RentalContracts
        ' ([Code],[Amount]) values (@Code,@Amount); set @newcode=@@identity" and "Update
        ' RentalContracts set Code=@Code,Amount=@Amount where Serial=@Serial".
        Dim InsertSYntax As New StringBuilder("Insert Into RentalContracts (")
        Dim UpdateSYntax As New StringBuilder("Update RentalContracts set ")

        Dim ValSYntax As New StringBuilder()
        For Each Col As EnumColumns In Columns
            ' Insert column names are bracketed, while the update text writes them bare.
            InsertSYntax.Append("[").Append(GetColumnName(Col)).Append("]").Append(",")
            ' ValSYntax gets its comma before each entry after the first, whereas the other two
            ' builders add one after every entry and trim the last below.
            If ValSYntax.Length <> 0 Then ValSYntax.Append(",")
            ValSYntax.Append("@").Append(GetColumnName(Col))
            UpdateSYntax.Append(GetColumnName(Col)).Append("=").Append("@").Append(GetColumnName(Col)).Append(",")
        Next
        InsertSYntax.Remove(InsertSYntax.Length - 1, 1)
        ' The statement ends by copying @@identity into @newcode, which is read back after each
        ' insert.
        InsertSYntax.Append(") values (").Append(ValSYntax.ToString).Append("); set @newcode=@@identity")
        ValSYntax = Nothing

        UpdateSYntax.Remove(UpdateSYntax.Length - 1, 1)
        ' PrimaryColumn selects the row an update hits; its value is taken later from the row's
        ' current version, not its original one.
        UpdateSYntax.Append(" where ").Append(GetColumnName(PrimaryColumn)).Append("=").Append("@").Append(GetColumnName(PrimaryColumn))

        Dim Cn As SqlClient.SqlConnection = Nothing
        Dim ResultValue As Boolean = False
        Dim UseTrans As Boolean = False
        If IsNothing(DBTrans) Then
            Cn = New SqlClient.SqlConnection(ConStr)
        Else
            Cn = DBTrans.Connection
            UseTrans = True
        End If
        ' The command starts with no text; the insert or update template is set for each row in
        ' the loop.
        Using Cm As New SqlClient.SqlCommand("", Cn)
            Try
                If Not UseTrans Then
                    Cn.Open()
                    ' ByRef again: the caller's variable holds the transaction opened here until it
                    ' is finished and set back to Nothing.
                    DBTrans = Cn.BeginTransaction()
                End If
                ' The command is enlisted once, before the loop, so every insert and update runs
                ' in the same transaction as the deletes.
                Cm.Transaction = DBTrans
                For Each j As DataRow In Tablex.Rows
                    ' Rows whose state is neither Added, Modified nor Deleted match no Case and
                    ' are not written.
                    Select Case j.RowState
                        Case DataRowState.Added, DataRowState.Modified
                            If j.RowState = DataRowState.Added Then
                                Cm.CommandText = InsertSYntax.ToString
                            Else
                                Cm.CommandText = UpdateSYntax.ToString
                            End If
                            With Cm.Parameters
                                ' Parameters are rebuilt for every row because the set differs:
                                ' inserts need the @newcode output, updates need the
                                ' primary-column value.
                                .Clear()
                                For Each Col As EnumColumns In Columns
                                    ' Each value is read from the row's current version by column
                                    ' name; a DBNull cell is sent as a database NULL.
                                    .AddWithValue("@" & GetColumnName(Col), j(GetColumnName(Col)))
                                Next
                                If j.RowState = DataRowState.Added Then
                                    .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output
                                Else
                                    .AddWithValue("@" & GetColumnName(PrimaryColumn), j(GetColumnName(PrimaryColumn)))
                                End If
                            End With
                            Cm.ExecuteNonQuery()
                            ' The identity of a new row is written back into the row's Serial
                            ' column, whatever PrimaryColumn is, so after the call the DataTable
                            ' holds the database keys of the inserted rows.
                            If j.RowState = DataRowState.Added Then j(GetColumnName(EnumColumns.Serial)) = Cm.Parameters.Item("@newcode").Value
                        Case DataRowState.Deleted
                            ' A deleted row's values can be read only through
                            ' DataRowVersion.Original. DeleteItem receives DBTrans, so it runs in
                            ' transaction mode and throws on failure, which lands in the Catch
                            ' below; its return value is not needed.
                            DeleteItem(CInt(j(GetColumnName(EnumColumns.Serial), DataRowVersion.Original)), DBTrans)

                    End Select
                Next
                If Not UseTrans Then
                    ' Commit happens only after every row went through, so with a private
                    ' transaction a failure on any row leaves nothing written in the database.
                    DBTrans.Commit()
                    DBTrans = Nothing
                    Cn.Close()
                End If
                ' True only when every row went through and, for a private transaction, the commit
                ' succeeded.
                ResultValue = True
            Catch ex As Exception
                LogError(ex, " ::RentalContracts.UpdateDataTable")
                ResultValue = False
                ' Inside a caller's transaction nothing is rolled back here, and the new Exception
                ' carries no detail. In both modes, Serial values already written into Added rows
                ' stay in the DataTable after a rollback.
                If UseTrans Then Throw New Exception
                ' DBTrans is still Nothing here only when Open or BeginTransaction failed.
                If Not IsNothing(DBTrans) Then DBTrans.Rollback()
                DBTrans = Nothing
                Cn.Dispose()
            End Try
        End Using
        Return ResultValue
    End Function


    ''' <summary>
    ''' Runs GetDataTable with the same arguments, outside any transaction and without random order,
    ''' and turns each row of the first result table into a RentalContractInfo. Only the fields
    ''' named in Cols are filled; others keep their defaults, so a record built from {Serial, Code}
    ''' has Client 0 and Remarks "". With paging the first table is the page, and the RowsCount
    ''' table is not returned. A query with no rows gives an empty list, and any failure gives
    ''' Nothing.
    ''' </summary>
    Public Function GetListDataObj(ByVal Cols As List(Of EnumColumns), _
                                   ByVal Filters As List(Of Criteria), _
                                        Optional ByVal RowNumber As RangeInfo = Nothing, _
                                        Optional ByVal ResultsCount As Integer = 0, _
                                        Optional ByVal SortColumns As List(Of SortColumn) = Nothing, _
                                        Optional ByVal GroupBy As List(Of EnumColumns) = Nothing) As List(Of RentalContractInfo)
        Dim ResultsList As New List(Of RentalContractInfo)
        Try
            ' If GetDataTable failed and returned a DataSet without tables, Tables(0) throws, and
            ' the Catch turns that into Nothing.
            For Each Row As DataRow In GetDataTable(Cols, Filters, RowNumber, ResultsCount, SortColumns, , GroupBy).Tables(0).Rows
                Dim LineObj As New RentalContractInfo()
                ' Each entry in Cols is copied through the Case for its field; an entry without a
                ' Case here is ignored.
                For Each Col As EnumColumns In Cols
                    Select Case Col
                        Case EnumColumns.Serial
                            If Not IsDBNull(Row(GetColumnName(Col))) Then LineObj.Serial = CInt(Row(GetColumnName(Col)))
                        Case EnumColumns.Code
                            If Not IsDBNull(Row(GetColumnName(Col))) Then LineObj.Code = CStr(Row(GetColumnName(Col)))
                        Case EnumColumns.Fromdate
                            If Not IsDBNull(Row(GetColumnName(Col))) Then LineObj.Fromdate = CInt(Row(GetColumnName(Col)))
                        Case EnumColumns.Fromtime
                            If Not IsDBNull(Row(GetColumnName(Col))) Then LineObj.Fromtime = CInt(Row(GetColumnName(Col)))
                        Case EnumColumns.Todate
                            If Not IsDBNull(Row(GetColumnName(Col))) Then LineObj.Todate = CInt(Row(GetColumnName(Col)))
                        Case EnumColumns.Totime
                            If Not IsDBNull(Row(GetColumnName(Col))) Then LineObj.Totime = CInt(Row(GetColumnName(Col)))
                        Case EnumColumns.Client
                            If Not IsDBNull(Row(GetColumnName(Col))) Then LineObj.Client = CInt(Row(GetColumnName(Col)))
                        Case EnumColumns.Maxhours
                            If Not IsDBNull(Row(GetColumnName(Col))) Then LineObj.Maxhours = CInt(Row(GetColumnName(Col)))
                        Case EnumColumns.Maxkm
                            If Not IsDBNull(Row(GetColumnName(Col))) Then LineObj.Maxkm = CInt(Row(GetColumnName(Col)))
                        Case EnumColumns.Sidetype
                            If Not IsDBNull(Row(GetColumnName(Col))) Then LineObj.Sidetype = CInt(Row(GetColumnName(Col)))
                        Case EnumColumns.Sidecode
                            If Not IsDBNull(Row(GetColumnName(Col))) Then LineObj.Sidecode = CInt(Row(GetColumnName(Col)))
                        Case EnumColumns.Scode
                            If Not IsDBNull(Row(GetColumnName(Col))) Then LineObj.Scode = CInt(Row(GetColumnName(Col)))
                        Case EnumColumns.Servernow
                            ' Servernow goes through CDate, Amount through CDec and the other
                            ' numbers through CInt; a value that will not convert throws, and the
                            ' whole list becomes Nothing.
                            If Not IsDBNull(Row(GetColumnName(Col))) Then LineObj.Servernow = CDate(Row(GetColumnName(Col)))
                        Case EnumColumns.Remarks
                            If Not IsDBNull(Row(GetColumnName(Col))) Then LineObj.Remarks = CStr(Row(GetColumnName(Col)))
                        Case EnumColumns.Startlocation
                            If Not IsDBNull(Row(GetColumnName(Col))) Then LineObj.Startlocation = CStr(Row(GetColumnName(Col)))
                        Case EnumColumns.Endlocation
                            If Not IsDBNull(Row(GetColumnName(Col))) Then LineObj.Endlocation = CStr(Row(GetColumnName(Col)))
                        Case EnumColumns.Fromworker
                            If Not IsDBNull(Row(GetColumnName(Col))) Then LineObj.Fromworker = CInt(Row(GetColumnName(Col)))
                        Case EnumColumns.Toworker
                            If Not IsDBNull(Row(GetColumnName(Col))) Then LineObj.Toworker = CInt(Row(GetColumnName(Col)))
                        Case EnumColumns.Startkm
                            If Not IsDBNull(Row(GetColumnName(Col))) Then LineObj.Startkm = CInt(Row(GetColumnName(Col)))
                        Case EnumColumns.Endkm
                            If Not IsDBNull(Row(GetColumnName(Col))) Then LineObj.Endkm = CInt(Row(GetColumnName(Col)))
                        Case EnumColumns.ContractStatus
                            If Not IsDBNull(Row(GetColumnName(Col))) Then LineObj.ContractStatus = CInt(Row(GetColumnName(Col)))
                        Case EnumColumns.Document
                            If Not IsDBNull(Row(GetColumnName(Col))) Then LineObj.Document = CInt(Row(GetColumnName(Col)))
                        Case EnumColumns.Itemcode
                            If Not IsDBNull(Row(GetColumnName(Col))) Then LineObj.Itemcode = CInt(Row(GetColumnName(Col)))
                        Case EnumColumns.Amount
                            If Not IsDBNull(Row(GetColumnName(Col))) Then LineObj.Amount = CDec(Row(GetColumnName(Col)))
                        Case EnumColumns.Coin
                            If Not IsDBNull(Row(GetColumnName(Col))) Then LineObj.Coin = CInt(Row(GetColumnName(Col)))

                    End Select
                Next
                ' Objects are added in the order of the result table, which follows SortColumns
                ' or, with paging, RowNumber.
                ResultsList.Add(LineObj)
            Next

        Catch ex As Exception
            LogError(ex, " :: RentalContracts.GetListDataObj")
            ResultsList = Nothing
        End Try

        Return ResultsList
    End Function

#Region " Create New Empty Object , Overloading Function"

    ''' <summary>
    ''' Builds a RentalContractInfo from the given values without touching the database or the
    ''' cache. Unlike SaveData it also takes Servernow, so the object can carry every field.
    ''' </summary>
    Public Function GetObject(ByVal Serial As Integer,
                              ByVal Code As String,
                              ByVal Fromdate As Integer,
                              ByVal Fromtime As Integer,
                              ByVal Todate As Integer,
                              ByVal Totime As Integer,
                              ByVal Client As Integer,
                              ByVal Maxhours As Integer,
                              ByVal Maxkm As Integer,
                              ByVal Sidetype As Integer,
                              ByVal Sidecode As Integer,
                              ByVal Scode As Integer,
                              ByVal Servernow As Date,
                              ByVal Remarks As String,
                              ByVal Startlocation As String,
                              ByVal Endlocation As String,
                              ByVal Fromworker As Integer,
                              ByVal Toworker As Integer,
                              ByVal Startkm As Integer,
                              ByVal Endkm As Integer,
                              ByVal ContractStatus As Integer,
                              ByVal Document As Integer,
                              ByVal Itemcode As Integer,
                              ByVal Amount As Decimal,
                              ByVal Coin As Integer
                            ) As RentalContractInfo

        Dim I As New RentalContractInfo
        With I
            .Serial = Serial
            .Code = Code
            .Fromdate = Fromdate
            .Fromtime = Fromtime
            .Todate = Todate
            .Totime = Totime
            .Client = Client
            .Maxhours = Maxhours
            .Maxkm = Maxkm
            .Sidetype = Sidetype
            .Sidecode = Sidecode
            .Scode = Scode
            .Servernow = Servernow
            .Remarks = Remarks
            .Startlocation = Startlocation
            .Endlocation = Endlocation
            .Fromworker = Fromworker
            .Toworker = Toworker
            .Startkm = Startkm
            .Endkm = Endkm
            .ContractStatus = ContractStatus
            .Document = Document
            .Itemcode = Itemcode
            .Amount = Amount
            .Coin = Coin

        End With
        Return I
    End Function

#End Region

#Region " Public Properites DB , UI Access "

    ''' <summary>
    ''' Per-field access; every property below follows this pattern and differs only in column and
    ''' type. Get returns the cached field when the cache holds this Serial; otherwise it loads
    ''' Serial and caches the whole record. Set with UpdateDB writes this one column for Serial.
    ''' With UpdateInternalObj it stores the value in the cache when the cache holds Serial, and
    ''' otherwise leaves the cache as it is. The cache is not updated when the write failed: without
    ''' DBTrans a failed write is logged and rethrown; with DBTrans it is rethrown in a new
    ''' Exception that carries it.
    ''' </summary>
    Public Property Code(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As String
        Get
            ' Serial 0 can hit a cache left by a LoadItem that found no row, since that record
            ' also has Serial 0.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Code
            ' LoadItem's result, which is Nothing after a failed load, passes through CheckLoaded
            ' before its field is read.
            Return CheckLoaded(LoadItem(Serial), Serial).Code
        End Get
        Set(ByVal value As String)
            Dim ColName As String = GetColumnName(EnumColumns.Code)

            If UpdateDB Then
                Dim s As New StringBuilder("Update RentalContracts set ")
                ' Example: Serial 42 gives "Update RentalContracts set [Code]=@Code where
                ' Serial=42"; the value travels as a parameter, and the key is written into the
                ' text as digits.
                s.Append("[").Append(ColName).Append("]").Append("=" & "@" & ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Cn As SqlClient.SqlConnection = Nothing
                Dim UseTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Cn = New SqlClient.SqlConnection(ConStr)
                Else
                    Cn = DBTrans.Connection
                    UseTrans = True
                End If
                Using Cm As New SqlClient.SqlCommand(s.ToString, Cn)
                    s = Nothing
                    Cm.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        ' Enlisting in the caller's transaction takes the place of opening; a
                        ' transaction's connection is already open.
                        If UseTrans Then Cm.Transaction = DBTrans Else Cn.Open()
                        Cm.ExecuteNonQuery()
                        If Not UseTrans Then Cn.Close()
                    Catch ex As Exception
                        ' Inside a transaction the error is wrapped with its message and the
                        ' original as InnerException, and is not logged here; outside one it is
                        ' logged and rethrown with Throw, which keeps the original stack trace.
                        If UseTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::RentalContracts.Code")
                        Throw
                    Finally
                        If Not UseTrans Then Cn.Dispose()
                    End Try
                End Using
            End If

            If UpdateInternalObj Then
                ' A cache holding another Serial, or none, is left as it is; the next getter
                ' loads the row.
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Code = value
            End If
        End Set
    End Property

    Public Property Fromdate(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            ' Every getter here tests the same DataObj, so reading Fromdate for one Serial and
            ' then Code for another makes the second call reload and replace the cache.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Fromdate
            Return CheckLoaded(LoadItem(Serial), Serial).Fromdate
        End Get
        Set(ByVal value As Integer)
            Dim ColName As String = GetColumnName(EnumColumns.Fromdate)

            ' With UpdateDB False nothing reaches the database, and only the cache changes, and
            ' only when it holds this Serial.
            If UpdateDB Then
                Dim s As New StringBuilder("Update RentalContracts set ")
                s.Append("[").Append(ColName).Append("]").Append("=" & "@" & ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Cn As SqlClient.SqlConnection = Nothing
                Dim UseTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Cn = New SqlClient.SqlConnection(ConStr)
                Else
                    Cn = DBTrans.Connection
                    UseTrans = True
                End If
                Using Cm As New SqlClient.SqlCommand(s.ToString, Cn)
                    s = Nothing
                    Cm.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If UseTrans Then Cm.Transaction = DBTrans Else Cn.Open()
                        Cm.ExecuteNonQuery()
                        If Not UseTrans Then Cn.Close()
                    Catch ex As Exception
                        If UseTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::RentalContracts.Fromdate")
                        Throw
                    Finally
                        If Not UseTrans Then Cn.Dispose()
                    End Try
                End Using
            End If

            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Fromdate = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Fromtime, like the other numeric fields, is sent as int with no range or format check before
    ''' it is written.
    ''' </summary>
    Public Property Fromtime(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Fromtime
            Return CheckLoaded(LoadItem(Serial), Serial).Fromtime
        End Get
        Set(ByVal value As Integer)
            Dim ColName As String = GetColumnName(EnumColumns.Fromtime)

            If UpdateDB Then
                Dim s As New StringBuilder("Update RentalContracts set ")
                s.Append("[").Append(ColName).Append("]").Append("=" & "@" & ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Cn As SqlClient.SqlConnection = Nothing
                Dim UseTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Cn = New SqlClient.SqlConnection(ConStr)
                Else
                    Cn = DBTrans.Connection
                    UseTrans = True
                End If
                Using Cm As New SqlClient.SqlCommand(s.ToString, Cn)
                    s = Nothing
                    Cm.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If UseTrans Then Cm.Transaction = DBTrans Else Cn.Open()
                        Cm.ExecuteNonQuery()
                        If Not UseTrans Then Cn.Close()
                    Catch ex As Exception
                        If UseTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::RentalContracts.Fromtime")
                        Throw
                    Finally
                        If Not UseTrans Then Cn.Dispose()
                    End Try
                End Using
            End If

            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Fromtime = value
            End If
        End Set
    End Property

    Public Property Todate(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Todate
            Return CheckLoaded(LoadItem(Serial), Serial).Todate
        End Get
        Set(ByVal value As Integer)
            Dim ColName As String = GetColumnName(EnumColumns.Todate)

            ' The affected-row count is not checked, so setting a property for a Serial with no
            ' row raises no error and changes nothing.
            If UpdateDB Then
                Dim s As New StringBuilder("Update RentalContracts set ")
                s.Append("[").Append(ColName).Append("]").Append("=" & "@" & ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Cn As SqlClient.SqlConnection = Nothing
                Dim UseTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Cn = New SqlClient.SqlConnection(ConStr)
                Else
                    Cn = DBTrans.Connection
                    UseTrans = True
                End If
                Using Cm As New SqlClient.SqlCommand(s.ToString, Cn)
                    s = Nothing
                    Cm.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If UseTrans Then Cm.Transaction = DBTrans Else Cn.Open()
                        Cm.ExecuteNonQuery()
                        If Not UseTrans Then Cn.Close()
                    Catch ex As Exception
                        If UseTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::RentalContracts.Todate")
                        Throw
                    Finally
                        If Not UseTrans Then Cn.Dispose()
                    End Try
                End Using
            End If

            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Todate = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Without DBTrans each setter call opens its own connection, so setting several fields costs
    ''' one connection and one round trip per field; passing a DBTrans groups them in one
    ''' transaction.
    ''' </summary>
    Public Property Totime(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Totime
            Return CheckLoaded(LoadItem(Serial), Serial).Totime
        End Get
        Set(ByVal value As Integer)
            Dim ColName As String = GetColumnName(EnumColumns.Totime)

            If UpdateDB Then
                Dim s As New StringBuilder("Update RentalContracts set ")
                s.Append("[").Append(ColName).Append("]").Append("=" & "@" & ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Cn As SqlClient.SqlConnection = Nothing
                Dim UseTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Cn = New SqlClient.SqlConnection(ConStr)
                Else
                    Cn = DBTrans.Connection
                    UseTrans = True
                End If
                Using Cm As New SqlClient.SqlCommand(s.ToString, Cn)
                    s = Nothing
                    Cm.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If UseTrans Then Cm.Transaction = DBTrans Else Cn.Open()
                        Cm.ExecuteNonQuery()
                        If Not UseTrans Then Cn.Close()
                    Catch ex As Exception
                        If UseTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::RentalContracts.Totime")
                        Throw
                    Finally
                        If Not UseTrans Then Cn.Dispose()
                    End Try
                End Using
            End If

            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Totime = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Only this column is written; the other cached fields stay as loaded even if the row changed
    ''' in the database meanwhile.
    ''' </summary>
    Public Property Client(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Client
            Return CheckLoaded(LoadItem(Serial), Serial).Client
        End Get
        Set(ByVal value As Integer)
            Dim ColName As String = GetColumnName(EnumColumns.Client)

            If UpdateDB Then
                Dim s As New StringBuilder("Update RentalContracts set ")
                s.Append("[").Append(ColName).Append("]").Append("=" & "@" & ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Cn As SqlClient.SqlConnection = Nothing
                Dim UseTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Cn = New SqlClient.SqlConnection(ConStr)
                Else
                    Cn = DBTrans.Connection
                    UseTrans = True
                End If
                Using Cm As New SqlClient.SqlCommand(s.ToString, Cn)
                    s = Nothing
                    Cm.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If UseTrans Then Cm.Transaction = DBTrans Else Cn.Open()
                        Cm.ExecuteNonQuery()
                        If Not UseTrans Then Cn.Close()
                    Catch ex As Exception
                        If UseTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::RentalContracts.Client")
                        Throw
                    Finally
                        If Not UseTrans Then Cn.Dispose()
                    End Try
                End Using
            End If

            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Client = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' DBTrans is ByVal here, unlike the batch methods, so a setter never starts, commits or clears
    ''' a transaction; it only uses one the caller already opened.
    ''' </summary>
    Public Property Maxhours(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Maxhours
            Return CheckLoaded(LoadItem(Serial), Serial).Maxhours
        End Get
        Set(ByVal value As Integer)
            Dim ColName As String = GetColumnName(EnumColumns.Maxhours)

            If UpdateDB Then
                Dim s As New StringBuilder("Update RentalContracts set ")
                s.Append("[").Append(ColName).Append("]").Append("=" & "@" & ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Cn As SqlClient.SqlConnection = Nothing
                Dim UseTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Cn = New SqlClient.SqlConnection(ConStr)
                Else
                    Cn = DBTrans.Connection
                    UseTrans = True
                End If
                Using Cm As New SqlClient.SqlCommand(s.ToString, Cn)
                    s = Nothing
                    Cm.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If UseTrans Then Cm.Transaction = DBTrans Else Cn.Open()
                        Cm.ExecuteNonQuery()
                        If Not UseTrans Then Cn.Close()
                    Catch ex As Exception
                        If UseTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::RentalContracts.Maxhours")
                        Throw
                    Finally
                        If Not UseTrans Then Cn.Dispose()
                    End Try
                End Using
            End If

            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Maxhours = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' The getter ignores UpdateDB, UpdateInternalObj and DBTrans; on a miss it reads through
    ''' LoadItem, outside any transaction.
    ''' </summary>
    Public Property Maxkm(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Maxkm
            Return CheckLoaded(LoadItem(Serial), Serial).Maxkm
        End Get
        Set(ByVal value As Integer)
            Dim ColName As String = GetColumnName(EnumColumns.Maxkm)

            If UpdateDB Then
                Dim s As New StringBuilder("Update RentalContracts set ")
                s.Append("[").Append(ColName).Append("]").Append("=" & "@" & ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Cn As SqlClient.SqlConnection = Nothing
                Dim UseTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Cn = New SqlClient.SqlConnection(ConStr)
                Else
                    Cn = DBTrans.Connection
                    UseTrans = True
                End If
                Using Cm As New SqlClient.SqlCommand(s.ToString, Cn)
                    s = Nothing
                    Cm.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If UseTrans Then Cm.Transaction = DBTrans Else Cn.Open()
                        Cm.ExecuteNonQuery()
                        If Not UseTrans Then Cn.Close()
                    Catch ex As Exception
                        If UseTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::RentalContracts.Maxkm")
                        Throw
                    Finally
                        If Not UseTrans Then Cn.Dispose()
                    End Try
                End Using
            End If

            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Maxkm = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Passing UpdateInternalObj False with a database write leaves a cached copy of this Serial
    ''' holding the old value until the next LoadItem.
    ''' </summary>
    Public Property Sidetype(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Sidetype
            Return CheckLoaded(LoadItem(Serial), Serial).Sidetype
        End Get
        Set(ByVal value As Integer)
            Dim ColName As String = GetColumnName(EnumColumns.Sidetype)

            If UpdateDB Then
                Dim s As New StringBuilder("Update RentalContracts set ")
                s.Append("[").Append(ColName).Append("]").Append("=" & "@" & ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Cn As SqlClient.SqlConnection = Nothing
                Dim UseTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Cn = New SqlClient.SqlConnection(ConStr)
                Else
                    Cn = DBTrans.Connection
                    UseTrans = True
                End If
                Using Cm As New SqlClient.SqlCommand(s.ToString, Cn)
                    s = Nothing
                    Cm.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If UseTrans Then Cm.Transaction = DBTrans Else Cn.Open()
                        Cm.ExecuteNonQuery()
                        If Not UseTrans Then Cn.Close()
                    Catch ex As Exception
                        If UseTrans Then Throw New Exception(ex.Message, ex)
                        ' The text handed to LogError names this property, which tells the logged
                        ' failures of the different setters apart.
                        LogError(ex, " ::RentalContracts.Sidetype")
                        Throw
                    Finally
                        If Not UseTrans Then Cn.Dispose()
                    End Try
                End Using
            End If

            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Sidetype = value
            End If
        End Set
    End Property

    Public Property Sidecode(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Sidecode
            Return CheckLoaded(LoadItem(Serial), Serial).Sidecode
        End Get
        Set(ByVal value As Integer)
            Dim ColName As String = GetColumnName(EnumColumns.Sidecode)

            If UpdateDB Then
                Dim s As New StringBuilder("Update RentalContracts set ")
                s.Append("[").Append(ColName).Append("]").Append("=" & "@" & ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Cn As SqlClient.SqlConnection = Nothing
                Dim UseTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Cn = New SqlClient.SqlConnection(ConStr)
                Else
                    Cn = DBTrans.Connection
                    UseTrans = True
                End If
                Using Cm As New SqlClient.SqlCommand(s.ToString, Cn)
                    s = Nothing
                    Cm.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If UseTrans Then Cm.Transaction = DBTrans Else Cn.Open()
                        Cm.ExecuteNonQuery()
                        If Not UseTrans Then Cn.Close()
                    Catch ex As Exception
                        If UseTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::RentalContracts.Sidecode")
                        Throw
                    Finally
                        If Not UseTrans Then Cn.Dispose()
                    End Try
                End Using
            End If

            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Sidecode = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Example: with DataObj holding Serial 7, setting Scode(7) = 3 writes 3 to the row and then to
    ''' DataObj.Scode, so the next Scode(7) getter returns 3 without a query.
    ''' </summary>
    Public Property Scode(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Scode
            Return CheckLoaded(LoadItem(Serial), Serial).Scode
        End Get
        Set(ByVal value As Integer)
            Dim ColName As String = GetColumnName(EnumColumns.Scode)

            If UpdateDB Then
                Dim s As New StringBuilder("Update RentalContracts set ")
                s.Append("[").Append(ColName).Append("]").Append("=" & "@" & ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Cn As SqlClient.SqlConnection = Nothing
                Dim UseTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Cn = New SqlClient.SqlConnection(ConStr)
                Else
                    Cn = DBTrans.Connection
                    UseTrans = True
                End If
                Using Cm As New SqlClient.SqlCommand(s.ToString, Cn)
                    s = Nothing
                    Cm.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If UseTrans Then Cm.Transaction = DBTrans Else Cn.Open()
                        Cm.ExecuteNonQuery()
                        If Not UseTrans Then Cn.Close()
                    Catch ex As Exception
                        If UseTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::RentalContracts.Scode")
                        Throw
                    Finally
                        If Not UseTrans Then Cn.Dispose()
                    End Try
                End Using
            End If

            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Scode = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' The only Date property; AddWithValue sends a Date as a datetime parameter.
    ''' </summary>
    Public Property Servernow(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Date
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Servernow
            Return CheckLoaded(LoadItem(Serial), Serial).Servernow
        End Get
        Set(ByVal value As Date)
            Dim ColName As String = GetColumnName(EnumColumns.Servernow)

            If UpdateDB Then
                Dim s As New StringBuilder("Update RentalContracts set ")
                s.Append("[").Append(ColName).Append("]").Append("=" & "@" & ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Cn As SqlClient.SqlConnection = Nothing
                Dim UseTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Cn = New SqlClient.SqlConnection(ConStr)
                Else
                    Cn = DBTrans.Connection
                    UseTrans = True
                End If
                Using Cm As New SqlClient.SqlCommand(s.ToString, Cn)
                    s = Nothing
                    Cm.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If UseTrans Then Cm.Transaction = DBTrans Else Cn.Open()
                        Cm.ExecuteNonQuery()
                        If Not UseTrans Then Cn.Close()
                    Catch ex As Exception
                        If UseTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::RentalContracts.Servernow")
                        Throw
                    Finally
                        If Not UseTrans Then Cn.Dispose()
                    End Try
                End Using
            End If

            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Servernow = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' String values are sent through AddWithValue as nvarchar, with the parameter size taken from
    ''' the value.
    ''' </summary>
    Public Property Remarks(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As String
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Remarks
            Return CheckLoaded(LoadItem(Serial), Serial).Remarks
        End Get
        Set(ByVal value As String)
            Dim ColName As String = GetColumnName(EnumColumns.Remarks)

            If UpdateDB Then
                Dim s As New StringBuilder("Update RentalContracts set ")
                s.Append("[").Append(ColName).Append("]").Append("=" & "@" & ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Cn As SqlClient.SqlConnection = Nothing
                Dim UseTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Cn = New SqlClient.SqlConnection(ConStr)
                Else
                    Cn = DBTrans.Connection
                    UseTrans = True
                End If
                Using Cm As New SqlClient.SqlCommand(s.ToString, Cn)
                    s = Nothing
                    Cm.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If UseTrans Then Cm.Transaction = DBTrans Else Cn.Open()
                        Cm.ExecuteNonQuery()
                        If Not UseTrans Then Cn.Close()
                    Catch ex As Exception
                        If UseTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::RentalContracts.Remarks")
                        Throw
                    Finally
                        If Not UseTrans Then Cn.Dispose()
                    End Try
                End Using
            End If

            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Remarks = value
            End If
        End Set
    End Property

    Public Property Startlocation(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As String
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Startlocation
            Return CheckLoaded(LoadItem(Serial), Serial).Startlocation
        End Get
        Set(ByVal value As String)
            Dim ColName As String = GetColumnName(EnumColumns.Startlocation)

            If UpdateDB Then
                Dim s As New StringBuilder("Update RentalContracts set ")
                s.Append("[").Append(ColName).Append("]").Append("=" & "@" & ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Cn As SqlClient.SqlConnection = Nothing
                Dim UseTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Cn = New SqlClient.SqlConnection(ConStr)
                Else
                    Cn = DBTrans.Connection
                    UseTrans = True
                End If
                Using Cm As New SqlClient.SqlCommand(s.ToString, Cn)
                    s = Nothing
                    Cm.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If UseTrans Then Cm.Transaction = DBTrans Else Cn.Open()
                        Cm.ExecuteNonQuery()
                        If Not UseTrans Then Cn.Close()
                    Catch ex As Exception
                        If UseTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::RentalContracts.Startlocation")
                        Throw
                    Finally
                        If Not UseTrans Then Cn.Dispose()
                    End Try
                End Using
            End If

            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Startlocation = value
            End If
        End Set
    End Property

    Public Property Endlocation(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As String
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Endlocation
            Return CheckLoaded(LoadItem(Serial), Serial).Endlocation
        End Get
        Set(ByVal value As String)
            Dim ColName As String = GetColumnName(EnumColumns.Endlocation)

            If UpdateDB Then
                Dim s As New StringBuilder("Update RentalContracts set ")
                s.Append("[").Append(ColName).Append("]").Append("=" & "@" & ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Cn As SqlClient.SqlConnection = Nothing
                Dim UseTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Cn = New SqlClient.SqlConnection(ConStr)
                Else
                    Cn = DBTrans.Connection
                    UseTrans = True
                End If
                Using Cm As New SqlClient.SqlCommand(s.ToString, Cn)
                    s = Nothing
                    Cm.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        ' Outside a transaction the connection is opened inside the Try, so a
                        ' failed open is logged and rethrown the same way as a failed update.
                        If UseTrans Then Cm.Transaction = DBTrans Else Cn.Open()
                        Cm.ExecuteNonQuery()
                        If Not UseTrans Then Cn.Close()
                    Catch ex As Exception
                        If UseTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::RentalContracts.Endlocation")
                        Throw
                    Finally
                        If Not UseTrans Then Cn.Dispose()
                    End Try
                End Using
            End If

            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Endlocation = value
            End If
        End Set
    End Property

    Public Property Fromworker(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Fromworker
            Return CheckLoaded(LoadItem(Serial), Serial).Fromworker
        End Get
        Set(ByVal value As Integer)
            Dim ColName As String = GetColumnName(EnumColumns.Fromworker)

            If UpdateDB Then
                Dim s As New StringBuilder("Update RentalContracts set ")
                s.Append("[").Append(ColName).Append("]").Append("=" & "@" & ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Cn As SqlClient.SqlConnection = Nothing
                Dim UseTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Cn = New SqlClient.SqlConnection(ConStr)
                Else
                    Cn = DBTrans.Connection
                    UseTrans = True
                End If
                Using Cm As New SqlClient.SqlCommand(s.ToString, Cn)
                    s = Nothing
                    Cm.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If UseTrans Then Cm.Transaction = DBTrans Else Cn.Open()
                        Cm.ExecuteNonQuery()
                        If Not UseTrans Then Cn.Close()
                    Catch ex As Exception
                        If UseTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::RentalContracts.Fromworker")
                        Throw
                    Finally
                        If Not UseTrans Then Cn.Dispose()
                    End Try
                End Using
            End If

            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Fromworker = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Example: Toworker(42, False, True) = 9 changes only the cached record, and only if it holds
    ''' Serial 42; the database keeps its old value.
    ''' </summary>
    Public Property Toworker(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Toworker
            Return CheckLoaded(LoadItem(Serial), Serial).Toworker
        End Get
        Set(ByVal value As Integer)
            Dim ColName As String = GetColumnName(EnumColumns.Toworker)

            If UpdateDB Then
                Dim s As New StringBuilder("Update RentalContracts set ")
                s.Append("[").Append(ColName).Append("]").Append("=" & "@" & ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Cn As SqlClient.SqlConnection = Nothing
                Dim UseTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Cn = New SqlClient.SqlConnection(ConStr)
                Else
                    Cn = DBTrans.Connection
                    UseTrans = True
                End If
                Using Cm As New SqlClient.SqlCommand(s.ToString, Cn)
                    s = Nothing
                    Cm.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If UseTrans Then Cm.Transaction = DBTrans Else Cn.Open()
                        Cm.ExecuteNonQuery()
                        If Not UseTrans Then Cn.Close()
                    Catch ex As Exception
                        If UseTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::RentalContracts.Toworker")
                        Throw
                    Finally
                        If Not UseTrans Then Cn.Dispose()
                    End Try
                End Using
            End If

            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Toworker = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Startkm and Endkm are written by separate statements; setting both through these properties
    ''' without DBTrans keeps the first write even if the second fails.
    ''' </summary>
    Public Property Startkm(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Startkm
            Return CheckLoaded(LoadItem(Serial), Serial).Startkm
        End Get
        Set(ByVal value As Integer)
            Dim ColName As String = GetColumnName(EnumColumns.Startkm)

            If UpdateDB Then
                Dim s As New StringBuilder("Update RentalContracts set ")
                s.Append("[").Append(ColName).Append("]").Append("=" & "@" & ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Cn As SqlClient.SqlConnection = Nothing
                Dim UseTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Cn = New SqlClient.SqlConnection(ConStr)
                Else
                    Cn = DBTrans.Connection
                    UseTrans = True
                End If
                Using Cm As New SqlClient.SqlCommand(s.ToString, Cn)
                    s = Nothing
                    Cm.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If UseTrans Then Cm.Transaction = DBTrans Else Cn.Open()
                        Cm.ExecuteNonQuery()
                        If Not UseTrans Then Cn.Close()
                    Catch ex As Exception
                        If UseTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::RentalContracts.Startkm")
                        Throw
                    Finally
                        If Not UseTrans Then Cn.Dispose()
                    End Try
                End Using
            End If

            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Startkm = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Any Integer is accepted; nothing here compares Endkm with Startkm.
    ''' </summary>
    Public Property Endkm(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Endkm
            Return CheckLoaded(LoadItem(Serial), Serial).Endkm
        End Get
        Set(ByVal value As Integer)
            Dim ColName As String = GetColumnName(EnumColumns.Endkm)

            If UpdateDB Then
                Dim s As New StringBuilder("Update RentalContracts set ")
                s.Append("[").Append(ColName).Append("]").Append("=" & "@" & ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Cn As SqlClient.SqlConnection = Nothing
                Dim UseTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Cn = New SqlClient.SqlConnection(ConStr)
                Else
                    Cn = DBTrans.Connection
                    UseTrans = True
                End If
                Using Cm As New SqlClient.SqlCommand(s.ToString, Cn)
                    s = Nothing
                    Cm.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If UseTrans Then Cm.Transaction = DBTrans Else Cn.Open()
                        Cm.ExecuteNonQuery()
                        If Not UseTrans Then Cn.Close()
                    Catch ex As Exception
                        If UseTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::RentalContracts.Endkm")
                        Throw
                    Finally
                        If Not UseTrans Then Cn.Dispose()
                    End Try
                End Using
            End If

            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Endkm = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' The status is stored as a plain Integer, with no check against a set of allowed values
    ''' before writing.
    ''' </summary>
    Public Property ContractStatus(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.ContractStatus
            Return CheckLoaded(LoadItem(Serial), Serial).ContractStatus
        End Get
        Set(ByVal value As Integer)
            Dim ColName As String = GetColumnName(EnumColumns.ContractStatus)

            If UpdateDB Then
                Dim s As New StringBuilder("Update RentalContracts set ")
                s.Append("[").Append(ColName).Append("]").Append("=" & "@" & ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Cn As SqlClient.SqlConnection = Nothing
                Dim UseTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Cn = New SqlClient.SqlConnection(ConStr)
                Else
                    Cn = DBTrans.Connection
                    UseTrans = True
                End If
                Using Cm As New SqlClient.SqlCommand(s.ToString, Cn)
                    s = Nothing
                    Cm.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If UseTrans Then Cm.Transaction = DBTrans Else Cn.Open()
                        Cm.ExecuteNonQuery()
                        If Not UseTrans Then Cn.Close()
                    Catch ex As Exception
                        If UseTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::RentalContracts.ContractStatus")
                        Throw
                    Finally
                        If Not UseTrans Then Cn.Dispose()
                    End Try
                End Using
            End If

            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.ContractStatus = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' GetLinkedSalesDocSerial reads this same column but returns it only when it matches a serial
    ''' in documents; this property returns it as stored.
    ''' </summary>
    Public Property Document(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Document
            Return CheckLoaded(LoadItem(Serial), Serial).Document
        End Get
        Set(ByVal value As Integer)
            Dim ColName As String = GetColumnName(EnumColumns.Document)

            If UpdateDB Then
                Dim s As New StringBuilder("Update RentalContracts set ")
                s.Append("[").Append(ColName).Append("]").Append("=" & "@" & ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Cn As SqlClient.SqlConnection = Nothing
                Dim UseTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Cn = New SqlClient.SqlConnection(ConStr)
                Else
                    Cn = DBTrans.Connection
                    UseTrans = True
                End If
                Using Cm As New SqlClient.SqlCommand(s.ToString, Cn)
                    s = Nothing
                    Cm.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If UseTrans Then Cm.Transaction = DBTrans Else Cn.Open()
                        Cm.ExecuteNonQuery()
                        If Not UseTrans Then Cn.Close()
                    Catch ex As Exception
                        If UseTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::RentalContracts.Document")
                        Throw
                    Finally
                        If Not UseTrans Then Cn.Dispose()
                    End Try
                End Using
            End If

            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Document = value
            End If
        End Set
    End Property

    Public Property Itemcode(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Itemcode
            Return CheckLoaded(LoadItem(Serial), Serial).Itemcode
        End Get
        Set(ByVal value As Integer)
            Dim ColName As String = GetColumnName(EnumColumns.Itemcode)

            If UpdateDB Then
                Dim s As New StringBuilder("Update RentalContracts set ")
                ' Same shape as the other setters: one column, one parameter, the key in the text;
                ' e.g. Serial 42 gives "Update RentalContracts set [Itemcode]=@Itemcode where
                ' Serial=42".
                s.Append("[").Append(ColName).Append("]").Append("=" & "@" & ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Cn As SqlClient.SqlConnection = Nothing
                Dim UseTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Cn = New SqlClient.SqlConnection(ConStr)
                Else
                    Cn = DBTrans.Connection
                    UseTrans = True
                End If
                Using Cm As New SqlClient.SqlCommand(s.ToString, Cn)
                    s = Nothing
                    Cm.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If UseTrans Then Cm.Transaction = DBTrans Else Cn.Open()
                        Cm.ExecuteNonQuery()
                        If Not UseTrans Then Cn.Close()
                    Catch ex As Exception
                        If UseTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::RentalContracts.Itemcode")
                        Throw
                    Finally
                        If Not UseTrans Then Cn.Dispose()
                    End Try
                End Using
            End If

            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Itemcode = value
            End If
        End Set
    End Property

    Public Property Amount(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Decimal
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Amount
            Return CheckLoaded(LoadItem(Serial), Serial).Amount
        End Get
        Set(ByVal value As Decimal)
            Dim ColName As String = GetColumnName(EnumColumns.Amount)

            If UpdateDB Then
                Dim s As New StringBuilder("Update RentalContracts set ")
                s.Append("[").Append(ColName).Append("]").Append("=" & "@" & ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Cn As SqlClient.SqlConnection = Nothing
                Dim UseTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Cn = New SqlClient.SqlConnection(ConStr)
                Else
                    Cn = DBTrans.Connection
                    UseTrans = True
                End If
                Using Cm As New SqlClient.SqlCommand(s.ToString, Cn)
                    s = Nothing
                    ' AddWithValue infers the decimal parameter's precision and scale from the
                    ' value itself.
                    Cm.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If UseTrans Then Cm.Transaction = DBTrans Else Cn.Open()
                        Cm.ExecuteNonQuery()
                        If Not UseTrans Then Cn.Close()
                    Catch ex As Exception
                        If UseTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::RentalContracts.Amount")
                        Throw
                    Finally
                        If Not UseTrans Then Cn.Dispose()
                    End Try
                End Using
            End If

            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Amount = value
            End If
        End Set
    End Property

    Public Property Coin(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Coin
            Return CheckLoaded(LoadItem(Serial), Serial).Coin
        End Get
        Set(ByVal value As Integer)
            Dim ColName As String = GetColumnName(EnumColumns.Coin)

            If UpdateDB Then
                Dim s As New StringBuilder("Update RentalContracts set ")
                s.Append("[").Append(ColName).Append("]").Append("=" & "@" & ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Cn As SqlClient.SqlConnection = Nothing
                Dim UseTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Cn = New SqlClient.SqlConnection(ConStr)
                Else
                    Cn = DBTrans.Connection
                    UseTrans = True
                End If
                Using Cm As New SqlClient.SqlCommand(s.ToString, Cn)
                    s = Nothing
                    Cm.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If UseTrans Then Cm.Transaction = DBTrans Else Cn.Open()
                        Cm.ExecuteNonQuery()
                        If Not UseTrans Then Cn.Close()
                    Catch ex As Exception
                        If UseTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::RentalContracts.Coin")
                        Throw
                    Finally
                        If Not UseTrans Then Cn.Dispose()
                    End Try
                End Using
            End If

            ' Like every per-field setter, this one ends by updating the cache only when it
            ' already holds this Serial; a setter never loads a row into the cache.
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Coin = value
            End If
        End Set
    End Property

#End Region

#Region " Get column name "
    ''' <summary>
    ''' Maps each EnumColumns member to its table column; every name returned equals the member
    ''' name. NoColumnName gives "", and a value outside the enum reaches Case Else and comes back
    ''' as its ToString, e.g. "99" for CType(99, EnumColumns).
    ''' </summary>
    Public Function GetColumnName(ByVal Col As EnumColumns) As String
        Select Case Col
            Case EnumColumns.Serial
                Return "Serial"

            Case EnumColumns.Code
                Return "Code"

            Case EnumColumns.Fromdate
                Return "Fromdate"

            Case EnumColumns.Fromtime
                Return "Fromtime"

            Case EnumColumns.Todate
                Return "Todate"

            Case EnumColumns.Totime
                Return "Totime"

            Case EnumColumns.Client
                Return "Client"

            Case EnumColumns.Maxhours
                Return "Maxhours"

            Case EnumColumns.Maxkm
                Return "Maxkm"

            Case EnumColumns.Sidetype
                Return "Sidetype"

            Case EnumColumns.Sidecode
                Return "Sidecode"

            Case EnumColumns.Scode
                Return "Scode"

            Case EnumColumns.Servernow
                Return "Servernow"

            Case EnumColumns.Remarks
                Return "Remarks"

            Case EnumColumns.Startlocation
                Return "Startlocation"

            Case EnumColumns.Endlocation
                Return "Endlocation"

            Case EnumColumns.Fromworker
                Return "Fromworker"

            Case EnumColumns.Toworker
                Return "Toworker"

            Case EnumColumns.Startkm
                Return "Startkm"

            Case EnumColumns.Endkm
                Return "Endkm"

            Case EnumColumns.ContractStatus
                Return "ContractStatus"

            Case EnumColumns.Document
                Return "Document"

            Case EnumColumns.Itemcode
                Return "Itemcode"

            Case EnumColumns.Amount
                Return "Amount"

            Case EnumColumns.Coin
                Return "Coin"

            Case EnumColumns.NoColumnName
                Return ""

            Case Else
                Return Col.ToString
        End Select
    End Function
#End Region

#Region " Other Functions - Code Behind-Hidden "
    ''' <summary>
    ''' Returns the order by text for GetDataTable, starting with a space. Example: Code descending
    ''' then Serial give " order by [Code] desc,[Serial]", and RandomResults appends ",newid()".
    ''' RandomResults alone gives " order by newid() ", which shuffles rows because newid() yields a
    ''' new value for each row; with neither the result is "".
    ''' </summary>
    Private Function GetSortQuery(ByVal SortCols As List(Of SortColumn), Optional ByVal RandomResults As Boolean = False) As String
        Dim SortSTR As New StringBuilder
        With SortSTR
            If Not IsNothing(SortCols) Then
                If SortCols.Count > 0 Then
                    .Append(" order by ")
                    For Each SortCol As SortColumn In SortCols
                        ' Sort column names are bracketed, unlike the select list.
                        .Append("[").Append(GetColumnName(SortCol.Column)).Append("]").Append(IIf(SortCol.IsDesc, " desc", "")).Append(",")
                    Next
                    ' Drops the comma after the last sort column.
                    .Remove(.Length - 1, 1)
                End If
            End If
            If RandomResults Then
                If SortSTR.Length > 0 Then
                    .Append(",").Append("newid()")
                Else
                    .Append(" order by newid() ")
                End If
            End If
        End With

        Return SortSTR.ToString
    End Function

    ''' <summary>
    ''' Builds the filter text that follows "Serial&lt;&gt;0 ". Each condition is written as joiner,
    ''' optional "(", column, operator from GetOperation, value, optional ")". Txt values become a
    ''' parameter named after the column and numbered by its place in PList. RangeValues add two
    ''' numbered parameters. Int values are written into the text as digits.
    ''' </summary>
    Private Function Getfilters(ByVal Filters As List(Of Criteria), ByRef PList As List(Of SqlParameter)) As String
        Dim WhereSTR As New StringBuilder
        With WhereSTR
            If Not IsNothing(Filters) Then
                Dim IsRangeEnable As Boolean = True
                For Each Condition As Criteria In Filters
                    IsRangeEnable = True
                    ' A RangeValues condition whose RangeInfo is disabled is left out entirely,
                    ' joiner and brackets included; every other condition is written.
                    If Condition.DataType = EnumDataType.RangeValues Then If Not IsNothing(Condition.KeyValue) Then IsRangeEnable = DirectCast(Condition.KeyValue, RangeInfo).Enable
                    If IsRangeEnable Then
                        Select Case Condition.ConditionType
                            Case EnumCondition_And_Or.And_
                                .Append(" and ")
                            Case EnumCondition_And_Or.OR_
                                .Append(" or ")
                            Case EnumCondition_And_Or.Empty_
                                '' Do Nothing , First Condition
                        End Select
                        ' Brackets enclose whole conditions: OpenBracket is written after the
                        ' joiner and before the column, CloseBracket after the value.
                        Select Case Condition.Position
                            Case EnumConditionPosition.OpenBracket
                                .Append("(")
                        End Select


                        Select Case Condition.Operation
                            Case EnumOperation.Contains
                                ' For Contains the operator text comes first and wraps column and
                                ' value like a function call: operator, "(", column, ", ", value,
                                ' ")".
                                .Append(GetOperation(Condition.Operation)).Append("(")
                        End Select
                        Select Case Condition.ColName
                            ' NoColumnName writes no column, leaving only the operator and the
                            ' value for this condition.
                            Case EnumColumns.NoColumnName
                            Case Else
                                .Append(GetColumnName(Condition.ColName))
                        End Select
                        ' Between column and value goes ", " for Contains, nothing for
                        ' NO_Operation, and otherwise GetOperation's text.
                        Select Case Condition.Operation
                            Case EnumOperation.Contains
                                .Append(", ")
                            Case EnumOperation.NO_Operation
                                '' Do nothing
                            Case Else
                                .Append(GetOperation(Condition.Operation))
                        End Select
                        Select Case Condition.DataType
                            Case EnumDataType.Txt
                                Select Case Condition.Operation
                                    Case EnumOperation.Contains
                                        ' Contains text is reshaped by GetSearchQuery first; e.g.
                                        ' red car with And_ becomes the parameter value "red And
                                        ' car".
                                        .Append(AddFilterParameter(GetSearchQuery(Condition.KeyValue.ToString, Condition.ContainsType), PList))
                                    Case Else
                                        .Append(AddFilterParameter(Condition.KeyValue.ToString, PList))
                                End Select

                                ' AddFilterParameter numbers the parameter name by its place in
                                ' PList, so a second Txt condition on the same column gets its
                                ' own name.

                            Case EnumDataType.ListOfInteger
                                ' The list is written into the text by GetSerialsStrFromList, not
                                ' sent as a parameter.
                                .Append(GetSerialsStrFromList(Condition.KeyValue))

                            Case EnumDataType.Int
                                Dim i As Integer = CInt(Condition.KeyValue)
                                ' Int values pass through CInt and are written as digits; e.g.
                                ' KeyValue "5" adds 5 to the text, and a value CInt rejects throws
                                ' out of Getfilters.
                                .Append(i)

                            Case EnumDataType.RangeValues
                                If IsRangeEnable Then
                                    With DirectCast(Condition.KeyValue, RangeInfo)
                                        ' The range becomes two parameters joined by " And "; with
                                        ' no earlier parameters this reads "@FilterValue0 And
                                        ' @FilterValue1".
                                        WhereSTR.Append(AddFilterParameter(.FromValue, PList)).Append(" And ").Append(AddFilterParameter(.ToValue, PList))
                                    End With
                                End If
                            Case EnumDataType.No_DATA
                                '' Do Nothing for future DataType

                            Case Else
                                ' Any other data type is sent as a parameter unless KeyValue is
                                ' Nothing, in which case no value is written.
                                If Not IsNothing(Condition.KeyValue) Then .Append(AddFilterParameter(Condition.KeyValue, PList))
                        End Select
                        Select Case Condition.Operation
                            Case EnumOperation.Contains
                                ' The bracket opened for Contains closes before any CloseBracket
                                ' position is added.
                                .Append(")")
                        End Select
                        Select Case Condition.Position
                            Case EnumConditionPosition.CloseBracket
                                .Append(")")
                        End Select
                    End If

                Next
            End If
        End With
        Return WhereSTR.ToString
    End Function
    Private Function AddFilterParameter(ByVal Value As Object, ByVal PList As List(Of SqlParameter)) As String
        Dim ParName As String = "@FilterValue" & CStr(PList.Count)
        PList.Add(New SqlParameter(ParName, If(IsNothing(Value), CObj(DBNull.Value), CObj(Value))))
        Return ParName
    End Function

    ''' <summary>
    ''' Turns free text into a search expression for a Contains filter. Parts split on spaces are
    ''' joined with " And " or " Or " according to ContainsType; inside a double-quoted phrase they
    ''' are joined with " near " instead. Example: the input "red car" blue, quotes included, splits
    ''' into three parts and returns "red near car" And blue.
    ''' </summary>
    Private Function GetSearchQuery(ByVal Str As String, Optional ByVal ContainsType As EnumCondition_And_Or = EnumCondition_And_Or.And_) As String
        Dim SearchString As String
        ' RemoveEmptyEntries makes runs of spaces count as one separator; an empty or all-space
        ' Str gives no parts and returns "".
        Dim PartsS() As String = Str.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        Dim iCount As Integer = 0
        Dim StartS As New System.Text.StringBuilder
        Dim DoubleQuotes As Boolean = False
        With StartS
            While iCount < PartsS.Length
                If iCount <> 0 Then
                    If DoubleQuotes Then
                        ' No near is added next to a part that is a lone quote mark, so " red car
                        ' " with spaced quotes comes back as "red near car" without an extra near.
                        If PartsS(iCount - 1) <> """" And PartsS(iCount) <> """" Then
                            .Append(" near ")
                        End If
                    Else
                        ' Outside a phrase the joiner follows ContainsType; Empty_ matches neither
                        ' Case and adds nothing between parts.
                        Select Case ContainsType
                            Case EnumCondition_And_Or.And_
                                .Append(" And ")
                            Case EnumCondition_And_Or.OR_
                                .Append(" Or ")
                        End Select
                    End If
                End If

                ' An odd number of quote marks in a part toggles phrase mode, whether it opens or
                ' closes the phrase.
                If (PartsS(iCount).Length - PartsS(iCount).Replace("""", "").Length) Mod 2 = 1 Then
                    If DoubleQuotes Then
                        DoubleQuotes = False
                    Else
                        DoubleQuotes = True
                    End If

                End If

                ' The part is appended unchanged, quote marks included, so they reach the search
                ' text.
                StartS.Append(PartsS(iCount))
                iCount += 1

            End While
            SearchString = StartS.ToString
        End With
        Return SearchString
    End Function

    ''' <summary>
    ''' Removes common English words, single letters and single digits from s, ignoring case, then
    ''' collapses whitespace runs to one space and trims. Example: "The red car of Bob" becomes "red
    ''' car Bob". The \b boundaries leave words that merely contain a listed word intact, so
    ''' "anothers" is kept.
    ''' </summary>
    Public Function StripNoiseWords(ByVal s As String) As String
        Dim NoiseWords As String = "\s?\b(?:about|1|after|2|all|also|3|an|4|and|5|another|6|any|7|are|8|as|9|at|0|be|$|because|been|before|being|between|both|but|by|came|can|come|could|did|do|does|each|else|for|from|get|got|has|had|he|have|her|here|him|himself|his|how|if|in|into|is|it|its|just|like|make|many|me|might|more|most|much|must|my|never|no|now|of|on|only|or|other|our|out|over|re|said|same|see|should|since|so|some|still|such|take|than|that|the|their|them|then|there|these|they|this|those|through|to|too|under|up|use|very|want|was|way|we|well|were|what|when|where|which|while|who|will|with|would|you|your|a|b|c|d|e|f|g|h|i|j|k|l|m|n|o|p|q|r|s|t|u|v|w|x|y|z)\b\s?"
        ' The optional \s? on each side lets a removed word take one neighbouring space with it,
        ' and the replacement space keeps the remaining words apart.
        Dim S1 As String = System.Text.RegularExpressions.Regex.Replace(s, NoiseWords, " ", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        ' Removal can still leave several spaces in a row, which this pass collapses before Trim.
        S1 = System.Text.RegularExpressions.Regex.Replace(S1, "\s+", " ")
        Return S1.Trim()
    End Function
#End Region

#Region " IDisposable Support "
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Dropping the cache is the only cleanup; connections in this class are opened per call.
        ' disposedValue makes a second call do nothing.
        If Not Me.disposedValue Then
            DataObj = Nothing
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#End Region

End Class
