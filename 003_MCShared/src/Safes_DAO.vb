' Reads and writes rows of the SQL Server Safes table: single-record loads into SafeInfo, saves
' through the Addsafe procedure, deletes through Deletesafe, batch writes from a DataTable, and
' filtered, sorted, paged queries built as SQL text. Query text is assembled from EnumColumns
' through GetColumnName, with Getfilters turning a list of Criteria into a where-clause tail plus
' SqlParameters and GetSortQuery producing the order by. One loaded record is cached in DataObj;
' GetObj fills it, and the per-column properties read it and keep it in step after their updates.
' Most writing methods take an optional SqlTransaction: without one they open and dispose their
' own connection, and with one they run on the transaction's connection and leave commit, rollback
' and disposal to the caller.
Imports System.Data.SqlClient
Imports System.Text
''' <summary>
''' Each instance is bound to one connection string and holds no open connection between calls; only
''' the cached record in DataObj lives from one call to the next.
''' </summary>
Public Class Safes_DAO
    Implements IDisposable
#Region "Constructor"
    Public Sub New(ByVal _ConStr As String, ByVal _DBName As String)
        ConStr = _ConStr
        DBName = _DBName
    End Sub


#End Region
#Region "ColumnsInNewRecord"
    ''' <summary>
    ''' Each member maps to the Safes column of the same name through GetColumnName. NoColumnName
    ''' maps to an empty name, which Getfilters uses to write a criterion with no column before its
    ''' operator.
    ''' </summary>
    Enum EnumColumns
        Name
        Serial
        Remarks
        Status
        Branch
        Code
        Allowcoin
        Startcode
        Endcode
        NoColumnName
    End Enum
#End Region
#Region "Sort, Condition , Operations , Result Enums and Classes"
    ''' <summary>
    ''' Outcome reported by SaveData. SavedBefore is given when SQL Server raises error 2601, a
    ''' duplicate key in a unique index, and any other failure gives Error_.
    ''' </summary>
    Public Enum Result
        Error_
        Success
        SavedBefore
    End Enum

#Region "condition , operation  and sort classes"
    Enum EnumOperation
        Equal
        LessThan
        LessThanAndEqual
        GreaterThan
        GreaterThanAndEqual
        NotEqual
        Like_
        EqualList
        NotEqualList
        Between
        Contains
        NO_Operation
    End Enum
    ''' <summary>
    ''' Used in two places: as Criteria.ConditionType it picks the joiner written before a
    ''' criterion, and as Criteria.ContainsType it picks the joiner GetSearchQuery puts between
    ''' search words. Empty_ writes no joiner in either place.
    ''' </summary>
    Enum EnumCondition_And_Or
        And_
        OR_
        Empty_
    End Enum
    ''' <summary>
    ''' Lets a criterion open a bracket just after its joiner or close one after its value.
    ''' Getfilters does not count brackets, so the caller keeps opening and closing criteria in
    ''' balance.
    ''' </summary>
    Enum EnumConditionPosition
        NoBrackets
        OpenBracket
        CloseBracket
    End Enum
    ''' <summary>
    ''' Chooses how Getfilters writes a criterion's value: Int and ListOfInteger go into the SQL
    ''' text as literals, Txt, RangeValues, Dec, Date_ and Boolean_ become SqlParameters, and
    ''' No_DATA writes no value at all.
    ''' </summary>
    Enum EnumDataType
        Int
        Dec
        Txt
        Date_
        Boolean_
        ListOfInteger
        RangeValues
        No_DATA
    End Enum
    ''' <summary>
    ''' A from/to pair with an on switch. As a criterion value it is skipped entirely when Enable is
    ''' False. In GetDataTbl it selects a window of row numbers, inclusive at both ends because SQL
    ''' between is inclusive.
    ''' </summary>
    Public Class RangeInfo
        Public Enable As Boolean = False
        Public FromValue As Object = Nothing
        Public ToValue As Object = Nothing
        Public Sub New()

        End Sub
        Public Sub New(ByVal Enable_ As Boolean, ByVal FromValue_ As Object, ByVal ToValue_ As Object)
            Enable = Enable_
            FromValue = FromValue_
            ToValue = ToValue_
        End Sub
    End Class
    ''' <summary>
    ''' One where-clause condition for Getfilters. The parameterless constructor leaves each enum
    ''' field at its zero member (Name, Int, Equal, And_, NoBrackets, And_) and KeyValue at a bare
    ''' Object, so a usable criterion needs its fields set.
    ''' </summary>
    Public Class Criteria
        Public ColName As New EnumColumns
        Public DataType As New EnumDataType
        Public KeyValue As Object = New Object()
        Public Operation As New EnumOperation
        Public ConditionType As New EnumCondition_And_Or
        Public Position As New EnumConditionPosition
        Public ContainsType As EnumCondition_And_Or
        Public Sub New()

        End Sub
        ''' <summary>
        ''' The optional arguments default to a criterion joined with and, with no brackets, whose
        ''' contains search words are also joined with and.
        ''' </summary>
        Public Sub New(ByVal Column As EnumColumns, ByVal DataType_ As EnumDataType, ByVal Value As Object, ByVal Operation_ As EnumOperation, Optional ByVal CondType As EnumCondition_And_Or = EnumCondition_And_Or.And_, Optional ByVal ConditionPosition As EnumConditionPosition = EnumConditionPosition.NoBrackets, Optional ByVal ContainsSearchType As EnumCondition_And_Or = EnumCondition_And_Or.And_)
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
    ''' One order-by entry for GetSortQuery. IsDesc adds desc; otherwise the server's default
    ''' ascending order applies.
    ''' </summary>
    Public Class SortColumn
        Public Column As New EnumColumns
        Public IsDesc As Boolean = False
        Public Sub New(ByVal Col As EnumColumns, Optional ByVal IsDescending As Boolean = False)
            Column = Col
            IsDesc = IsDescending
        End Sub
    End Class
#End Region

#End Region


#Region "Fields"
    ''' <summary>
    ''' The one record this instance caches. GetObj replaces it, with Nothing when the load fails.
    ''' The property getters read it only when its Serial matches the one asked for, the setters
    ''' patch it under the same match, and Dispose clears it.
    ''' </summary>
    Private DataObj As SafeInfo = Nothing
    ''' <summary>
    ''' Connection string from which each instance method opens its own SqlConnection when no
    ''' transaction is passed.
    ''' </summary>
    Protected ConStr As String = ""
    Protected DBName As String = ""

#End Region

#Region "Public Methods"
#Region "Get"
    ''' <summary>
    ''' Loads one Safes row by Serial. When no row matches, the result is a fresh SafeInfo whose
    ''' Serial stays 0 and whose fields keep their defaults, so a later getter for the same Serial
    ''' misses the cache and queries again. On any exception the error is logged and Nothing is
    ''' returned.
    ''' </summary>
    Public Function GetObj(ByVal Serial As Integer, Optional ByVal UpdateInternalObj As Boolean = True) As SafeInfo
        Dim Info As New SafeInfo
        Using Con As New SqlConnection(ConStr)
            Using Cmd As New SqlCommand("select * from [Safes] where [" + GetColumnName(EnumColumns.Serial) + "]=@Serial", Con)
                Cmd.Parameters.AddWithValue("@Serial", Serial)
                Try
                    Con.Open()
                    Dim Dr As SqlDataReader = Cmd.ExecuteReader()
                    If Dr.Read Then

                        ' Serial is copied from the argument rather than from the row, and only
                        ' when a row was read.
                        Info.Serial = Serial

                        ' Columns that are NULL leave the SafeInfo default in place: an empty
                        ' string for Name and Remarks, and 0 for the integer fields.
                        If Not IsDBNull(Dr(GetColumnName(EnumColumns.Name))) Then Info.Name = Dr(GetColumnName(EnumColumns.Name))
                        If Not IsDBNull(Dr(GetColumnName(EnumColumns.Remarks))) Then Info.Remarks = Dr(GetColumnName(EnumColumns.Remarks))
                        If Not IsDBNull(Dr(GetColumnName(EnumColumns.Status))) Then Info.Status = Dr(GetColumnName(EnumColumns.Status))
                        If Not IsDBNull(Dr(GetColumnName(EnumColumns.Branch))) Then Info.Branch = Dr(GetColumnName(EnumColumns.Branch))
                        If Not IsDBNull(Dr(GetColumnName(EnumColumns.Code))) Then Info.Code = Dr(GetColumnName(EnumColumns.Code))
                        If Not IsDBNull(Dr(GetColumnName(EnumColumns.Allowcoin))) Then Info.Allowcoin = Dr(GetColumnName(EnumColumns.Allowcoin))
                        If Not IsDBNull(Dr(GetColumnName(EnumColumns.Startcode))) Then Info.Startcode = Dr(GetColumnName(EnumColumns.Startcode))
                        If Not IsDBNull(Dr(GetColumnName(EnumColumns.Endcode))) Then Info.Endcode = Dr(GetColumnName(EnumColumns.Endcode))
                    End If
                    Dr.Close()
                    Dr = Nothing
                    Con.Close()

                Catch ex As Exception
                    LogError(ex, " :: Safes.GetObj")
                    Info = Nothing
                End Try
            End Using
        End Using
        ' This runs after both the success and the failure path, so a failed load with
        ' UpdateInternalObj set drops whatever record was cached before.
        If UpdateInternalObj Then
            Me.DataObj = Info
        End If
        Return Info
    End Function

    ' Loads the record for a property getter and throws when the load fails.
    Private Function LoadCheckedItem(ByVal Serial As Integer) As SafeInfo
        Dim Info As SafeInfo = GetObj(Serial)
        If IsNothing(Info) Then Throw New Exception("Safes.GetObj failed for Serial " & Serial.ToString())
        Return Info
    End Function
#End Region
#Region "Save , Delete Item"
    ''' <summary>
    ''' Returned by SaveData. NewCode holds the saved Serial on success and 0 on any failure.
    ''' SaveData always passes an empty string for ErrTxt.
    ''' </summary>
    Public Class SaveResult
        Public NewCode As Integer = 0
        Public Result_ As Result = MC_Shared.Safes_DAO.Result.Success
        Public ErrTxt As String = ""
        Sub New()
            NewCode = 0
            Result_ = Result.Success
            ErrTxt = ""
        End Sub
        Friend Sub Finish(ByVal _NewCode As Integer, ByVal _Result As Result, ByVal ErrorTxt As String)
            NewCode = _NewCode
            Result_ = _Result
            ErrTxt = ErrorTxt
        End Sub
    End Class
    Public Function SaveData(ByVal Serial As Integer, ByVal Name As String, ByVal Remarks As String, ByVal Status As Integer, ByVal Branch As Integer, ByVal Code As Integer, ByVal Allowcoin As Integer, ByVal Startcode As Integer, ByVal Endcode As Integer, Optional ByRef DBTrans As SqlTransaction = Nothing) As SaveResult
        Dim Res As New SaveResult()
        Dim Con As SqlConnection = Nothing
        Dim IsTrans As Boolean = False
        ' With a caller's transaction the command runs on that transaction's connection, which
        ' must already be open; this method then never opens, closes or disposes it.
        If IsNothing(DBTrans) Then
            Con = New SqlConnection(ConStr)
        Else
            Con = DBTrans.Connection()
            IsTrans = True
        End If
        Using Cmd As New SqlCommand("Addsafe", Con)
            Cmd.CommandType = CommandType.StoredProcedure
            With Cmd.Parameters
                .AddWithValue("@" & GetColumnName(EnumColumns.Serial), Serial)
                .AddWithValue("@" & GetColumnName(EnumColumns.Name), Name)
                .AddWithValue("@" & GetColumnName(EnumColumns.Remarks), Remarks)
                .AddWithValue("@" & GetColumnName(EnumColumns.Status), Status)
                .AddWithValue("@" & GetColumnName(EnumColumns.Branch), Branch)
                .AddWithValue("@" & GetColumnName(EnumColumns.Code), Code)
                .AddWithValue("@" & GetColumnName(EnumColumns.Allowcoin), Allowcoin)
                .AddWithValue("@" & GetColumnName(EnumColumns.Startcode), Startcode)
                .AddWithValue("@" & GetColumnName(EnumColumns.Endcode), Endcode)
                .Add("@newcode", SqlDbType.Int).Direction = Data.ParameterDirection.Output
            End With
            If IsNothing(DBTrans) = False Then
                Cmd.Transaction = DBTrans
            End If
            Try
                If IsNothing(DBTrans) Then
                    Con.Open()
                End If
                Cmd.ExecuteNonQuery()
                ' Serial 0 makes the method read the procedure's @newcode output. For example,
                ' SaveData(0, ...) with @newcode set to 42 returns NewCode 42, while SaveData(17,
                ' ...) returns 17 whatever @newcode holds.
                If Serial = 0 Then Serial = CInt(Cmd.Parameters("@newcode").Value)
                If IsNothing(DBTrans) Then
                    Con.Close()
                End If
                Res.Finish(Serial, Result.Success, "")
            Catch ex As SqlException
                LogError(ex, " ::Safes.SaveData")
                ' 2601 is SQL Server's error for a duplicate key in a unique index. It is reported
                ' as SavedBefore so callers can tell it apart from other failures.
                If ex.Number = 2601 Then
                    Res.Finish(0, Result.SavedBefore, "")
                Else
                    Res.Finish(0, Result.Error_, "")
                End If
            Catch ex As Exception
                LogError(ex, " ::Safes.SaveData")
                Res.Finish(0, Result.Error_, "")
            Finally
                If IsNothing(DBTrans) Then
                    Con.Dispose()
                End If
            End Try
        End Using
        Return Res
    End Function
    ''' <summary>
    ''' Error_ is the zero member, so a variable declared with New EnumDeleteSafe starts as Error_
    ''' and stays so unless success is confirmed.
    ''' </summary>
    Enum EnumDeleteSafe
        Error_ = 0
        Success = 1
    End Enum

    Public Function DeleteItem(ByVal Serial As Integer, Optional ByRef DBTrans As SqlTransaction = Nothing) As EnumDeleteSafe
        Dim RetValue As New EnumDeleteSafe
        Dim Con As SqlConnection = Nothing
        Dim IsTrans As Boolean = False
        If IsNothing(DBTrans) Then
            Con = New SqlConnection(ConStr)
        Else
            Con = DBTrans.Connection()
            IsTrans = True
        End If
        Using Cmd As New SqlCommand("Deletesafe", Con)
            Cmd.CommandType = CommandType.StoredProcedure
            With Cmd.Parameters
                .Add("@errtxt", SqlDbType.NVarChar, 100).Direction = ParameterDirection.Output
                .AddWithValue("@Serial", Serial)
            End With
            Try
                If IsNothing(DBTrans) = False Then
                    Cmd.Transaction = DBTrans
                Else
                    Con.Open()
                End If
                Cmd.ExecuteNonQuery()
                If IsNothing(DBTrans) Then
                    Con.Close()
                End If
                ' The output is read after the connection is closed; output parameter values stay
                ' on the command object once it has run.
                Select Case Cmd.Parameters("@errtxt").Value.ToString
                    Case "1"
                        RetValue = EnumDeleteSafe.Success
                    Case Else
                        If Not IsNothing(DBTrans) Then
                            Throw New Exception
                        End If
                End Select
            Catch ex As Exception
                LogError(ex, " ::Safes.Delete Item")
                If Not IsNothing(DBTrans) Then
                    ' The exception raised for a refused delete is caught here too. It is logged
                    ' and replaced by a new exception with no message, so the caller sees neither
                    ' the procedure's text nor the original cause.
                    Throw New Exception
                End If
                RetValue = EnumDeleteSafe.Error_
            Finally
                If IsNothing(DBTrans) Then
                    Con.Dispose()
                End If
            End Try
        End Using
        Return RetValue
    End Function
    ''' <summary>
    ''' Deletes each Serial in turn through DeleteItem. Returns True only if every delete succeeded;
    ''' an empty list commits an empty transaction and returns True. With a caller's transaction, a
    ''' failure is thrown on rather than returned, and rolling back is left to the caller.
    ''' </summary>
    Public Function DeleteSomeItems(ByVal Serials As List(Of Integer), Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean
        Dim RetVal As Boolean = False
        Dim Con As SqlConnection = Nothing
        Dim IsTrans As Boolean = False
        If IsNothing(DBTrans) Then
            Con = New SqlConnection(ConStr)
        Else
            Con = DBTrans.Connection()
            IsTrans = True
        End If
        Try
            If Not IsTrans Then
                Con.Open()
                ' When no transaction is given, one is opened here, and all the deletes commit or
                ' roll back together. DBTrans is ByRef, so a caller that passed Nothing holds this
                ' transaction during the call; it is set back to Nothing when finished.
                DBTrans = Con.BeginTransaction()
            End If
            Dim Serial As Integer
            For Each Serial In Serials
                ' DeleteItem is always handed a transaction here, so a refused delete arrives as
                ' an exception and jumps to the Catch, where a transaction begun by this method is
                ' rolled back.
                If DeleteItem(Serial, DBTrans) = EnumDeleteSafe.Error_ Then Throw New Exception
            Next
            If Not IsTrans Then
                DBTrans.Commit()
                Con.Close()
            End If
            RetVal = True
        Catch ex As Exception
            LogError(ex, " ::Safes.DeleteSomeItems")
            RetVal = False
            If IsTrans Then
                Throw New Exception
            End If
            ' Rollback is reached only for a transaction this method began, since a caller's
            ' transaction has already caused a throw above.
            If IsNothing(DBTrans) = False Then DBTrans.Rollback()
        Finally
            If Not IsTrans Then
                DBTrans = Nothing
                Con.Dispose()
            End If
        End Try
        Return RetVal
    End Function
    ''' <summary>
    ''' Deletes every Safes row matching the criteria in one DELETE statement. The text starts with
    ''' Serial&lt;&gt;0 and Getfilters appends each criterion with its own joiner, so a Nothing or
    ''' empty filter list deletes every row whose Serial is not 0. For example, the single criterion
    ''' (Branch, Int, 3, Equal) gives DELETE From Safes where Serial&lt;&gt;0  and Branch=3.
    ''' </summary>
    Public Function DeleteSomeItems(ByVal Filters As List(Of Criteria), Optional ByRef DBTrans As SqlTransaction = Nothing) As EnumDeleteSafe
        Dim RetValue As New EnumDeleteSafe
        Dim Con As SqlConnection = Nothing
        Dim IsTrans As Boolean = False
        If IsNothing(DBTrans) Then
            Con = New SqlConnection(ConStr)
        Else
            Con = DBTrans.Connection()
            IsTrans = True
        End If
        Dim Sb As New System.Text.StringBuilder
        Dim Params As New List(Of SqlParameter)
        With Sb
            .Append("DELETE From Safes where ")
            .Append(GetColumnName(EnumColumns.Serial)).Append("<>0 ")
            .Append(Getfilters(Filters, Params))
        End With
        Using Cmd As New SqlCommand(Sb.ToString, Con)
            Sb = Nothing
            Cmd.CommandType = CommandType.Text
            ' Each parameter object from Getfilters is added to this one command; a SqlParameter
            ' can belong to only one command's collection at a time.
            If Params.Count > 0 Then
                For Each Param As SqlParameter In Params
                    Cmd.Parameters.Add(Param)
                Next
                Params.Clear()
            End If
            Params = Nothing
            Try
                If IsTrans Then
                    Cmd.Transaction = DBTrans
                Else
                    Con.Open()
                End If
                Cmd.ExecuteNonQuery()
                If Not IsTrans Then
                    Con.Close()
                End If
                RetValue = EnumDeleteSafe.Success
            Catch ex As Exception
                LogError(ex, " ::Safes.DeleteSomeItems")
                ' With a caller's transaction, a failure is thrown so the caller rolls back;
                ' otherwise Error_ is returned and nothing is thrown.
                If IsTrans Then
                    Throw New Exception
                End If
                RetValue = EnumDeleteSafe.Error_
            Finally
                If Not IsTrans Then
                    Con.Dispose()
                End If
            End Try
        End Using
        Return RetValue
    End Function

#End Region
#Region "Get DataTbl , ListData ,  Obj  Columns"
    ''' <summary>
    ''' Runs a select over Safes and returns the rows in a DataSet. Without an enabled RowNumber it
    ''' is one statement: optional top N, the listed columns, the base condition Serial&lt;&gt;0,
    ''' the filters, an optional group by and GetSortQuery's order by. With an enabled RowNumber it
    ''' numbers the rows in a common table expression and returns the requested window as the first
    ''' table and the total row count as a second. Fill errors are logged, and the DataSet is
    ''' returned as filled so far.
    ''' </summary>
    Public Function GetDataTbl(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), Optional ByVal RowNumber As RangeInfo = Nothing, Optional ByVal ResultsCount As Integer = 0, Optional ByVal SortColumns As List(Of SortColumn) = Nothing, Optional ByVal RandomResults As Boolean = False, Optional ByVal GroupBy As List(Of EnumColumns) = Nothing) As DataSet
        Dim Sb As New System.Text.StringBuilder
        Dim Params As New List(Of SqlParameter)
        Dim HasRowNumber As Boolean = False
        If Not IsNothing(RowNumber) AndAlso RowNumber.Enable Then HasRowNumber = True
        With Sb
            If HasRowNumber Then
                .Append("with tbl as (select ")
            Else
                .Append("select ")
                ' Top is placed here only in the plain form. In the row-number form it is applied
                ' to the outer select over tbl instead.
                If ResultsCount > 0 Then
                    .Append(" top ").Append(ResultsCount).Append(" ")
                End If
            End If

            ' Every column is followed by a comma. In the plain form the last comma is removed
            ' after the loop; in the row-number form it separates the last column from the
            ' Row_number expression.
            For Each U As EnumColumns In Cols
                .Append(GetColumnName(U)).Append(",")
            Next
            If HasRowNumber Then
                .Append("Row_number() over ( order by ")
                Dim HasOrder As Boolean = True
                If Not IsNothing(SortColumns) Then
                    If SortColumns.Count > 0 Then
                        ' GetSortQuery returns text that begins with order by; that prefix is
                        ' stripped because over() already supplies it. RandomResults has an effect
                        ' here only when sort columns exist, and it adds newid() as the last sort
                        ' key.
                        .Append(GetSortQuery(SortColumns, RandomResults).Replace(" order by ", ""))
                    Else
                        HasOrder = False
                    End If
                Else
                    HasOrder = False
                End If
                ' With no sort columns the numbering falls back to serial order. The lookup checks
                ' the EnumColumns names without regard to case, so with the current enum it always
                ' finds Serial. Cols(0) is used only when a group by leaves serial out, and Cols
                ' must then be non-empty.
                If Not HasOrder Then
                    Dim Names() As String = [Enum].GetNames(GetType(EnumColumns))
                    For I As Integer = 0 To Names.Length - 1
                        If Names(I).ToLower() = "serial" AndAlso (IsNothing(GroupBy) OrElse GroupBy.Count = 0 OrElse GroupBy.Contains(EnumColumns.Serial)) Then
                            .Append("serial")
                            HasOrder = True
                            Exit For
                        End If
                    Next
                    If Not HasOrder Then
                        .Append(GetColumnName(Cols(0)))
                    End If
                End If
                .Append(") as 'RowNumber'")
            Else
                .Remove(.Length - 1, 1)
            End If
            ' Serial<>0 is always present, so each filter fragment from Getfilters can begin with
            ' its and/or joiner.
            .Append(" From [safes] where ").Append(GetColumnName(EnumColumns.Serial)).Append("<>0 ")
            .Append(Getfilters(Filters, Params))
            ' Group by uses the same names as the select list. SQL Server requires each selected
            ' column that is not aggregated to appear here, so Cols and GroupBy must agree.
            If Not IsNothing(GroupBy) AndAlso GroupBy.Count > 0 Then
                .Append(" Group by ")
                For Each col As EnumColumns In GroupBy
                    .Append(GetColumnName(col)).Append(",")
                Next
                .Remove(.Length - 1, 1)
            End If
            If Not HasRowNumber Then
                .Append(GetSortQuery(SortColumns, RandomResults))
            Else
                ' Example with Cols Name,Serial, a sort by Name, and RowNumber 11 to 20: the batch
                ' is with tbl as (select Name,Serial,Row_number() over ( order by [Name]) as
                ' 'RowNumber' From [safes] where Serial<>0 )select  * from tbl where RowNumber
                ' between 11 and 20 order by RowNumber; followed by the same with clause and
                ' select  count(*) as RowsCount from tbl.
                .Append(")select ")
                ' SelectStr holds the whole with clause up to its select, so the second statement
                ' reuses it to count all numbered rows rather than just the window.
                Dim SelectStr As String = Sb.ToString
                If ResultsCount > 0 Then
                    .Append(" top ").Append(ResultsCount)
                End If
                .Append(" * from tbl")
                If RowNumber.Enable Then
                    ' CInt turns both bounds into integers written into the text; a value that
                    ' cannot convert throws here, before any query runs.
                    .Append(" where RowNumber between ").Append(CInt(RowNumber.FromValue)).Append(" and ").Append(CInt(RowNumber.ToValue))
                End If
                .Append(" order by RowNumber")
                .Append(";").Append(SelectStr).Append(" count(*) as RowsCount from tbl")
                SelectStr = Nothing

            End If
        End With
        ' The DataSet name D and the table names d0 and d1 are fixed, so callers can reach the
        ' window as d0 and the count as d1.
        Dim Ds As New DataSet("D")
        Using Con As New SqlConnection(ConStr)
            Using Cmd As New SqlCommand(Sb.ToString, Con)
                Sb = Nothing
                If Params.Count > 0 Then
                    For Each Par As SqlParameter In Params
                        Cmd.Parameters.Add(Par)
                    Next
                    Params.Clear()
                End If
                Params = Nothing
                Using Da As New SqlDataAdapter(Cmd)
                    Try
                        Da.Fill(Ds)
                        For I As Integer = 0 To Ds.Tables.Count - 1
                            Ds.Tables(I).TableName = "d" & I
                        Next
                    Catch ex As Exception
                        LogError(ex, " ::Safes.GetDataTbl")
                    End Try
                End Using
            End Using
        End Using
        Return Ds
    End Function

    ''' <summary>
    ''' Writes a DataTable's pending changes back to Safes inside one transaction: Added rows are
    ''' inserted, Modified rows are updated by PrimaryColumn, Deleted rows are removed through
    ''' DeleteItem, and Unchanged or Detached rows are skipped. Only the columns listed in Columns
    ''' are written, and each must exist in the table under its column name. Without a caller's
    ''' transaction, a failure rolls everything back and returns False; with one, it is thrown.
    ''' </summary>
    Public Function UpdateDataTbl(ByRef Tablex As DataTable, ByVal Columns As List(Of EnumColumns), ByVal PrimaryColumn As EnumColumns, Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean
        Dim Sb As New System.Text.StringBuilder("Insert Into Safes (")
        Dim RetBoolean As Boolean
        Dim Usb As New System.Text.StringBuilder("Update Safes set ")
        Dim Vsb As New System.Text.StringBuilder
        For Each Col As EnumColumns In Columns
            Sb.Append("[").Append(GetColumnName(Col)).Append("]").Append(",")
            If Vsb.Length <> 0 Then Vsb.Append(",")
            Vsb.Append("@").Append(GetColumnName(Col))
            Usb.Append(GetColumnName(Col)).Append("=@").Append(GetColumnName(Col)).Append(",")
        Next
        Sb.Remove(Sb.Length - 1, 1)
        ' For Columns Name and Code, the insert reads Insert Into Safes ([Name],[Code]) values
        ' (@Name,@Code); set @newcode=@@identity. With PrimaryColumn Serial, the update reads
        ' Update Safes set Name=@Name,Code=@Code where Serial=@Serial. @@identity is the last
        ' identity value made in the session.
        Sb.Append(") values (").Append(Vsb.ToString).Append("); set @newcode=@@identity")
        Vsb = Nothing

        Usb.Remove(Usb.Length - 1, 1)
        Usb.Append(" where ").Append(GetColumnName(PrimaryColumn)).Append("=@").Append(GetColumnName(PrimaryColumn))
        Dim Con As SqlConnection = Nothing
        Dim IsTrans As Boolean = False
        If IsNothing(DBTrans) Then
            Con = New SqlConnection(ConStr)
        Else
            Con = DBTrans.Connection()
            IsTrans = True
        End If
        Using Cmd As New SqlCommand("", Con)
            Try
                If Not IsTrans Then
                    Con.Open()
                    DBTrans = Con.BeginTransaction
                End If
                Cmd.Transaction = DBTrans
                For Each R As DataRow In Tablex.Rows
                    Select Case R.RowState
                        Case DataRowState.Modified, DataRowState.Added
                            If R.RowState = DataRowState.Added Then
                                Cmd.CommandText = Sb.ToString()
                            Else
                                Cmd.CommandText = Usb.ToString()
                            End If
                            With Cmd.Parameters
                                ' Parameters are cleared for each row because the one command is
                                ' reused with a different text and values.
                                .Clear()
                                For Each col As EnumColumns In Columns
                                    .AddWithValue("@" & GetColumnName(col), R(GetColumnName(col)))
                                Next
                                If R.RowState = DataRowState.Added Then
                                    .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output
                                Else
                                    .AddWithValue("@" & GetColumnName(PrimaryColumn), R(GetColumnName(PrimaryColumn)))
                                End If
                            End With
                            Cmd.ExecuteNonQuery()
                            If R.RowState = DataRowState.Added Then
                                ' The new identity is written into the row's Serial column
                                ' whatever PrimaryColumn is, so after a successful call the
                                ' caller's table holds the new keys.
                                R(GetColumnName(EnumColumns.Serial)) = Cmd.Parameters("@newcode").Value
                            End If
                        Case DataRowState.Deleted
                            ' A deleted row's current values cannot be read, so its Serial comes
                            ' from the Original version, whatever PrimaryColumn is. DeleteItem
                            ' receives the transaction, so a refused delete throws and rolls back
                            ' the whole table.
                            DeleteItem(R(GetColumnName(EnumColumns.Serial), DataRowVersion.Original), DBTrans)
                    End Select
                Next
                If Not IsTrans Then
                    DBTrans.Commit()
                    Con.Close()
                End If

                RetBoolean = True
            Catch ex As Exception
                LogError(ex, " ::Safes.UpdateDataTbl")
                RetBoolean = False
                If IsTrans Then
                    Throw New Exception
                Else
                    If Not IsNothing(DBTrans) Then DBTrans.Rollback()
                End If
            Finally
                If Not IsTrans Then
                    DBTrans = Nothing
                    Con.Dispose()
                End If
            End Try
        End Using
        Return RetBoolean
    End Function
    ''' <summary>
    ''' Runs GetDataTbl with the same arguments and no random ordering, and turns each row of the
    ''' first table into a SafeInfo. Only the fields named in Cols are filled; the others keep their
    ''' defaults. If the query failed and the DataSet has no table, Tables(0) throws; the exception
    ''' is caught here and logged, and Nothing is returned instead of a list.
    ''' </summary>
    Public Function GetListDataObj(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), Optional ByVal RowNumber As RangeInfo = Nothing, Optional ByVal ResultsCount As Integer = 0, Optional ByVal SortColumns As List(Of SortColumn) = Nothing, Optional ByVal GroupBy As List(Of EnumColumns) = Nothing) As List(Of SafeInfo)
        Dim ObjList As New List(Of SafeInfo)
        Try
            For Each R As DataRow In GetDataTbl(Cols, Filters, RowNumber, ResultsCount, SortColumns, False, GroupBy).Tables(0).Rows
                Dim Info As New SafeInfo
                For Each U As EnumColumns In Cols
                    Select Case U
                        Case EnumColumns.Name
                            ' Each value is assigned with an implicit conversion from the column's
                            ' type, and a NULL leaves the default in place.
                            If Not IsDBNull(R(GetColumnName(EnumColumns.Name))) Then Info.Name = R(GetColumnName(U))
                        Case EnumColumns.Serial
                            If Not IsDBNull(R(GetColumnName(EnumColumns.Serial))) Then Info.Serial = R(GetColumnName(U))
                        Case EnumColumns.Remarks
                            If Not IsDBNull(R(GetColumnName(EnumColumns.Remarks))) Then Info.Remarks = R(GetColumnName(U))
                        Case EnumColumns.Status
                            If Not IsDBNull(R(GetColumnName(EnumColumns.Status))) Then Info.Status = R(GetColumnName(U))
                        Case EnumColumns.Branch
                            If Not IsDBNull(R(GetColumnName(EnumColumns.Branch))) Then Info.Branch = R(GetColumnName(U))
                        Case EnumColumns.Code
                            If Not IsDBNull(R(GetColumnName(EnumColumns.Code))) Then Info.Code = R(GetColumnName(U))
                        Case EnumColumns.Allowcoin
                            If Not IsDBNull(R(GetColumnName(EnumColumns.Allowcoin))) Then Info.Allowcoin = R(GetColumnName(U))
                        Case EnumColumns.Startcode
                            If Not IsDBNull(R(GetColumnName(EnumColumns.Startcode))) Then Info.Startcode = R(GetColumnName(U))
                        Case EnumColumns.Endcode
                            If Not IsDBNull(R(GetColumnName(EnumColumns.Endcode))) Then Info.Endcode = R(GetColumnName(U))
                    End Select
                Next
                ObjList.Add(Info)
            Next
        Catch ex As Exception
            LogError(ex, " :: Safes.GetListDataObj")
            ObjList = Nothing
        End Try
        Return ObjList
    End Function
    ''' <summary>
    ''' Builds a SafeInfo from the arguments without touching the database or the cache.
    ''' </summary>
    Public Function GetObject(ByVal Name As String, ByVal Serial As Integer, ByVal Remarks As String, ByVal Status As Integer, ByVal Branch As Integer, ByVal Code As Integer, ByVal Allowcoin As Integer, ByVal Startcode As Integer, ByVal Endcode As Integer) As SafeInfo
        Dim Info As New SafeInfo
        With Info
            Info.Name = Name
            Info.Serial = Serial
            Info.Remarks = Remarks
            Info.Status = Status
            Info.Branch = Branch
            Info.Code = Code
            Info.Allowcoin = Allowcoin
            Info.Startcode = Startcode
            Info.Endcode = Endcode

        End With
        Return Info
    End Function
#End Region
#Region "properties"
    ''' <summary>
    ''' Plain holder for one Safes row. Name and Remarks start as empty strings and the integers at
    ''' 0, which is also what a load leaves when a column is NULL.
    ''' </summary>
    Public Class SafeInfo
        Public Name As String = ""
        Public Serial As Integer
        Public Remarks As String = ""
        Public Status As Integer
        Public Branch As Integer
        Public Code As Integer
        Public Allowcoin As Integer
        Public Startcode As Integer
        Public Endcode As Integer
    End Class
    ''' <summary>
    ''' The Default property, so dao(5) reads the name of safe 5 through the cache. The setter's
    ''' optional arguments choose whether to write to the database, whether to patch the cache and
    ''' which transaction to use. Unlike SaveData and the delete methods, DBTrans here is passed by
    ''' value.
    ''' </summary>
    Default Public Property Name(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As String
        Get
            ' The cached object is returned only when it holds the Serial passed. Otherwise
            ' GetObj loads Serial and caches that record as well.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Name
            ' When no row exists, GetObj returns an empty SafeInfo, so this gives "". When GetObj
            ' fails, LoadCheckedItem throws.
            Return LoadCheckedItem(Serial).Name

        End Get
        Set(ByVal value As String)
            ' The Serial is written into the SQL text as an integer literal and the new value is
            ' sent as a parameter. For Serial 9 the text is Update Safes set [Name]=@Name where
            ' Serial=9.
            If UpdateDB Then
                Dim Usb As New System.Text.StringBuilder("Update Safes set ")
                Dim V As String = GetColumnName(EnumColumns.Name)
                Usb.Append("[").Append(V).Append("]=@").Append(V).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Con As SqlConnection = Nothing
                Dim IsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection()
                    IsTrans = True
                End If
                Using Cmd As New SqlCommand(Usb.ToString, Con)
                    Usb = Nothing
                    Cmd.Parameters.AddWithValue("@" & V, value)
                    Try
                        If IsTrans Then
                            Cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        ' The affected-row count is not read: a Serial with no matching row raises
                        ' no error, and the setter goes on to the cache step as usual.
                        Cmd.ExecuteNonQuery()
                        If Not IsTrans Then Con.Close()
                    Catch ex As Exception
                        ' Inside a caller's transaction, a failure is thrown on with its cause so
                        ' the caller rolls back. Without a transaction the error is logged and
                        ' thrown on the same way.
                        If IsTrans Then
                            Throw New Exception(ex.Message, ex)
                        End If
                        LogError(ex, " ::Safes.Name")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If Not IsTrans Then Con.Dispose()
                    End Try

                End Using
            End If
            ' The cache is updated only when the database write worked or was skipped, and only when
            ' it holds this Serial; otherwise the next getter reads the database.
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Name = value
                End If
            End If

        End Set
    End Property
    ''' <summary>
    ''' Follows the same cache and update rules as Name. Remarks is not the Default property, so it
    ''' is read as dao.Remarks(serial).
    ''' </summary>
    Public Property Remarks(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As String
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Remarks
            ' LoadCheckedItem goes through GetObj with its default UpdateInternalObj, so reading
            ' one field of an uncached Serial replaces the cached record with that whole row.
            Return LoadCheckedItem(Serial).Remarks

        End Get
        Set(ByVal value As String)
            If UpdateDB Then
                Dim Usb As New System.Text.StringBuilder("Update Safes set ")
                Dim V As String = GetColumnName(EnumColumns.Remarks)
                Usb.Append("[").Append(V).Append("]=@").Append(V).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Con As SqlConnection = Nothing
                Dim IsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection()
                    IsTrans = True
                End If
                Using Cmd As New SqlCommand(Usb.ToString, Con)
                    Usb = Nothing
                    Cmd.Parameters.AddWithValue("@" & V, value)
                    Try
                        If IsTrans Then
                            Cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        Cmd.ExecuteNonQuery()
                        If Not IsTrans Then Con.Close()
                    Catch ex As Exception
                        If IsTrans Then
                            Throw New Exception(ex.Message, ex)
                        End If
                        LogError(ex, " ::Safes.Remarks")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If Not IsTrans Then Con.Dispose()
                    End Try

                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Remarks = value
                End If
            End If

        End Set
    End Property
    Public Property Status(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Status
            Return LoadCheckedItem(Serial).Status

        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim Usb As New System.Text.StringBuilder("Update Safes set ")
                Dim V As String = GetColumnName(EnumColumns.Status)
                Usb.Append("[").Append(V).Append("]=@").Append(V).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Con As SqlConnection = Nothing
                Dim IsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection()
                    IsTrans = True
                End If
                Using Cmd As New SqlCommand(Usb.ToString, Con)
                    Usb = Nothing
                    Cmd.Parameters.AddWithValue("@" & V, value)
                    Try
                        If IsTrans Then
                            Cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        Cmd.ExecuteNonQuery()
                        If Not IsTrans Then Con.Close()
                    Catch ex As Exception
                        If IsTrans Then
                            Throw New Exception(ex.Message, ex)
                        End If
                        LogError(ex, " ::Safes.Status")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If Not IsTrans Then Con.Dispose()
                    End Try

                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Status = value
                End If
            End If

        End Set
    End Property
    ''' <summary>
    ''' Integer counterpart of Name for the Branch column. A read returns 0 both when the row's
    ''' Branch is NULL and when no row has this Serial.
    ''' </summary>
    Public Property Branch(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Branch
            Return LoadCheckedItem(Serial).Branch

        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim Usb As New System.Text.StringBuilder("Update Safes set ")
                Dim V As String = GetColumnName(EnumColumns.Branch)
                Usb.Append("[").Append(V).Append("]=@").Append(V).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Con As SqlConnection = Nothing
                Dim IsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection()
                    IsTrans = True
                End If
                Using Cmd As New SqlCommand(Usb.ToString, Con)
                    Usb = Nothing
                    Cmd.Parameters.AddWithValue("@" & V, value)
                    Try
                        If IsTrans Then
                            Cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        Cmd.ExecuteNonQuery()
                        If Not IsTrans Then Con.Close()
                    Catch ex As Exception
                        If IsTrans Then
                            Throw New Exception(ex.Message, ex)
                        End If
                        LogError(ex, " ::Safes.Branch")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If Not IsTrans Then Con.Dispose()
                    End Try

                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Branch = value
                End If
            End If

        End Set
    End Property
    ''' <summary>
    ''' Writes Code by Serial. GetSafeAccountID_ViaCode looks rows up by this column and takes the
    ''' first match.
    ''' </summary>
    Public Property Code(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Code
            Return LoadCheckedItem(Serial).Code

        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim Usb As New System.Text.StringBuilder("Update Safes set ")
                Dim V As String = GetColumnName(EnumColumns.Code)
                Usb.Append("[").Append(V).Append("]=@").Append(V).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Con As SqlConnection = Nothing
                Dim IsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection()
                    IsTrans = True
                End If
                Using Cmd As New SqlCommand(Usb.ToString, Con)
                    Usb = Nothing
                    Cmd.Parameters.AddWithValue("@" & V, value)
                    Try
                        If IsTrans Then
                            Cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        Cmd.ExecuteNonQuery()
                        If Not IsTrans Then Con.Close()
                    Catch ex As Exception
                        If IsTrans Then
                            Throw New Exception(ex.Message, ex)
                        End If
                        LogError(ex, " ::Safes.Code")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If Not IsTrans Then Con.Dispose()
                    End Try

                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Code = value
                End If
            End If

        End Set
    End Property
    ''' <summary>
    ''' Uses the same cache match and transaction handling as Name, for the Allowcoin column.
    ''' </summary>
    Public Property Allowcoin(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Allowcoin
            Return LoadCheckedItem(Serial).Allowcoin

        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim Usb As New System.Text.StringBuilder("Update Safes set ")
                Dim V As String = GetColumnName(EnumColumns.Allowcoin)
                Usb.Append("[").Append(V).Append("]=@").Append(V).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Con As SqlConnection = Nothing
                Dim IsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection()
                    IsTrans = True
                End If
                Using Cmd As New SqlCommand(Usb.ToString, Con)
                    Usb = Nothing
                    Cmd.Parameters.AddWithValue("@" & V, value)
                    Try
                        If IsTrans Then
                            Cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        Cmd.ExecuteNonQuery()
                        If Not IsTrans Then Con.Close()
                    Catch ex As Exception
                        If IsTrans Then
                            Throw New Exception(ex.Message, ex)
                        End If
                        LogError(ex, " ::Safes.Allowcoin")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If Not IsTrans Then Con.Dispose()
                    End Try

                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Allowcoin = value
                End If
            End If

        End Set
    End Property
    ''' <summary>
    ''' Startcode and Endcode are set independently; no code here relates the two values to each
    ''' other.
    ''' </summary>
    Public Property Startcode(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Startcode
            Return LoadCheckedItem(Serial).Startcode

        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim Usb As New System.Text.StringBuilder("Update Safes set ")
                Dim V As String = GetColumnName(EnumColumns.Startcode)
                Usb.Append("[").Append(V).Append("]=@").Append(V).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Con As SqlConnection = Nothing
                Dim IsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection()
                    IsTrans = True
                End If
                Using Cmd As New SqlCommand(Usb.ToString, Con)
                    Usb = Nothing
                    Cmd.Parameters.AddWithValue("@" & V, value)
                    Try
                        If IsTrans Then
                            Cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        Cmd.ExecuteNonQuery()
                        If Not IsTrans Then Con.Close()
                    Catch ex As Exception
                        If IsTrans Then
                            Throw New Exception(ex.Message, ex)
                        End If
                        LogError(ex, " ::Safes.Startcode")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If Not IsTrans Then Con.Dispose()
                    End Try

                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Startcode = value
                End If
            End If

        End Set
    End Property
    ''' <summary>
    ''' With UpdateDB False the setter only patches the cache, and only when the cache holds this
    ''' Serial; otherwise the call changes nothing.
    ''' </summary>
    Public Property Endcode(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Endcode
            Return LoadCheckedItem(Serial).Endcode

        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim Usb As New System.Text.StringBuilder("Update Safes set ")
                Dim V As String = GetColumnName(EnumColumns.Endcode)
                Usb.Append("[").Append(V).Append("]=@").Append(V).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Con As SqlConnection = Nothing
                Dim IsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection()
                    IsTrans = True
                End If
                Using Cmd As New SqlCommand(Usb.ToString, Con)
                    Usb = Nothing
                    Cmd.Parameters.AddWithValue("@" & V, value)
                    Try
                        If IsTrans Then
                            Cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        Cmd.ExecuteNonQuery()
                        If Not IsTrans Then Con.Close()
                    Catch ex As Exception
                        If IsTrans Then
                            Throw New Exception(ex.Message, ex)
                        End If
                        LogError(ex, " ::Safes.Endcode")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If Not IsTrans Then Con.Dispose()
                    End Try

                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Endcode = value
                End If
            End If

        End Set
    End Property
#End Region

#End Region
#Region "Internal Functions Shared"
#Region "Data Access"
    ''' <summary>
    ''' Maps an operation to the SQL text placed between column and value. Word operators carry
    ''' surrounding spaces so they can sit between a column name and a value; contains is instead
    ''' used by Getfilters as a function name before an opening bracket. NO_Operation and any
    ''' unknown value give an empty string.
    ''' </summary>
    Protected Function GetOperation(ByVal Operation As EnumOperation) As String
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
            Case EnumOperation.EqualList
                Return " in "
            Case EnumOperation.NotEqualList
                Return " not in "
            Case EnumOperation.Between
                Return " between "
            Case EnumOperation.Contains
                Return " contains "
            Case EnumOperation.NO_Operation
                Return ""
            Case Else
                Return ""
        End Select
    End Function
    ''' <summary>
    ''' Builds an SQL in-list for EqualList and NotEqualList. The leading -1 means an empty list
    ''' still gives the valid list (-1), and [3, 5] gives (-1, 3, 5).
    ''' </summary>
    Protected Function GetSerialsStrFromList(ByVal Serials As List(Of Integer)) As String
        Dim Sb As New StringBuilder("(-1")
        For Each Serial As Integer In Serials
            Sb.Append(", ").Append(Serial)
        Next
        Sb.Append(")")
        Return Sb.ToString
    End Function
    ''' <summary>
    ''' Shared so the shared GetSafeAccountID_ViaCode can call it as well as the instance methods.
    ''' </summary>
    Shared Sub LogError(ByVal ExceptionStr As Exception, ByVal LocationStr As String)
    End Sub
#End Region
    ''' <summary>
    ''' Column names match the enum member names. Case Else returns the member's own name, and
    ''' NoColumnName returns an empty string.
    ''' </summary>
    Public Function GetColumnName(ByVal Col As EnumColumns) As String
        Select Case Col
            Case EnumColumns.Name
                Return "Name"
            Case EnumColumns.Serial
                Return "Serial"
            Case EnumColumns.Remarks
                Return "Remarks"
            Case EnumColumns.Status
                Return "Status"
            Case EnumColumns.Branch
                Return "Branch"
            Case EnumColumns.Code
                Return "Code"
            Case EnumColumns.Allowcoin
                Return "Allowcoin"
            Case EnumColumns.Startcode
                Return "Startcode"
            Case EnumColumns.Endcode
                Return "Endcode"
            Case EnumColumns.NoColumnName
                Return ""
            Case Else
                Return Col.ToString
        End Select
    End Function

    ''' <summary>
    ''' Example: Name ascending, then Serial descending, gives order by [Name],[Serial] desc. Adding
    ''' RandomResults gives order by [Name],[Serial] desc,newid(), and RandomResults with no sort
    ''' columns gives order by newid(). With neither, the result is empty and no order by is
    ''' written.
    ''' </summary>
    Private Function GetSortQuery(ByVal SortCols As List(Of SortColumn), Optional ByVal RandomResults As Boolean = False) As String
        Dim Sb As New System.Text.StringBuilder
        With Sb
            If Not IsNothing(SortCols) AndAlso SortCols.Count > 0 Then
                .Append(" order by ")
                For Each S As SortColumn In SortCols
                    .Append("[").Append(GetColumnName(S.Column)).Append("]").Append(IIf(S.IsDesc, " desc", "")).Append(",")
                Next
                .Remove(.Length - 1, 1)
            End If
            If RandomResults Then
                If Sb.Length > 0 Then
                    .Append(",").Append("newid()")
                Else
                    .Append(" order by newid() ")
                End If
            End If
        End With
        Return Sb.ToString
    End Function


    Private Function Getfilters(ByVal Filters As List(Of Criteria), ByRef PList As List(Of SqlParameter)) As String
        Dim Sb As New System.Text.StringBuilder
        If Not IsNothing(Filters) Then
            With Sb
                Dim AppendCond As Boolean = True
                For Each Co As Criteria In Filters
                    AppendCond = True
                    ' A RangeValues criterion whose range is disabled is skipped entirely, so its
                    ' joiner and any bracket it carries are dropped as well.
                    If Co.DataType = EnumDataType.RangeValues AndAlso Not IsNothing(Co.KeyValue) Then
                        AppendCond = DirectCast(Co.KeyValue, RangeInfo).Enable
                    End If

                    If AppendCond Then
                        Select Case Co.ConditionType
                            Case EnumCondition_And_Or.And_
                                .Append(" and ")
                            Case EnumCondition_And_Or.OR_
                                .Append(" or ")
                            Case EnumCondition_And_Or.Empty_
                        End Select
                        Select Case Co.Position
                            Case EnumConditionPosition.OpenBracket
                                .Append("(")
                        End Select
                        Select Case Co.Operation
                            Case EnumOperation.Contains
                                ' Contains produces "contains(Column, @ColumnN)". The search string
                                ' passed in the parameter is built by GetSearchQuery.
                                .Append(GetOperation(Co.Operation)).Append("(")
                        End Select

                        ' NoColumnName writes no column, so the criterion supplies only an
                        ' operator and a value.
                        Select Case Co.ColName
                            Case EnumColumns.NoColumnName
                            Case Else
                                .Append(GetColumnName(Co.ColName))
                        End Select
                        Select Case Co.Operation
                            Case EnumOperation.Contains
                                ' For Contains, a comma separates the column from the search
                                ' parameter inside the brackets. NO_Operation writes nothing, so
                                ' the value follows the column directly.
                                .Append(", ")
                            Case EnumOperation.NO_Operation
                            Case Else
                                .Append(GetOperation(Co.Operation))
                        End Select
                        Select Case Co.DataType
                            Case EnumDataType.Txt
                                Dim ParamName As String = "@" & GetColumnName(Co.ColName) & PList.Count
                                Select Case Co.Operation
                                    Case EnumOperation.Contains
                                        PList.Add(New SqlParameter(ParamName, GetSearchQuery(Co.KeyValue.ToString, Co.ContainsType)))
                                    Case Else
                                        PList.Add(New SqlParameter(ParamName, Co.KeyValue.ToString))
                                End Select
                                ' The parameter name is the column name followed by the parameter's
                                ' position in the list, so several Txt criteria on one column each
                                ' get their own name.
                                .Append(ParamName)
                            Case EnumDataType.ListOfInteger
                                ' ListOfInteger values are written as a literal list, for example
                                ' Serial in (-1, 4, 9) with EqualList. KeyValue must be a List(Of
                                ' Integer) or DirectCast throws.
                                .Append(GetSerialsStrFromList(DirectCast(Co.KeyValue, List(Of Integer))))
                            Case EnumDataType.Int
                                ' Int values are converted with CInt and written into the text as
                                ' literals, so no parameter is added for them.
                                .Append(CInt(Co.KeyValue))
                            Case EnumDataType.RangeValues
                                If AppendCond Then
                                    With DirectCast(Co.KeyValue, RangeInfo)
                                        ' Range bounds go in as two parameters. Together with the
                                        ' Between operation this gives, for example, "Status
                                        ' between @Status0 And @Status1".
                                        PList.Add(New SqlParameter("@" & GetColumnName(Co.ColName) & PList.Count, .FromValue))
                                        PList.Add(New SqlParameter("@" & GetColumnName(Co.ColName) & PList.Count, .ToValue))
                                        Sb.Append(PList(PList.Count - 2).ParameterName).Append(" And ").Append(PList(PList.Count - 1).ParameterName)
                                    End With
                                End If
                            Case EnumDataType.No_DATA
                            Case Else
                                ' Dec, Date_ and Boolean_ values are sent as a parameter.
                                PList.Add(New SqlParameter("@" & GetColumnName(Co.ColName) & PList.Count, Co.KeyValue))
                                .Append(PList(PList.Count - 1).ParameterName)
                        End Select
                        Select Case Co.Operation
                            Case EnumOperation.Contains
                                .Append(")")
                        End Select
                        Select Case Co.Position
                            Case EnumConditionPosition.CloseBracket
                                .Append(")")
                        End Select
                    End If
                Next
            End With
        End If
        Return Sb.ToString
    End Function

    ''' <summary>
    ''' Builds the search string for a contains predicate from free text. With Empty_ as
    ''' ContainsType, no joiner is added between words outside quotes, so red box gives redbox.
    ''' </summary>
    Private Function GetSearchQuery(ByVal Str As String, Optional ByVal ContainsType As EnumCondition_And_Or = EnumCondition_And_Or.And_) As String
        Dim Sb As New StringBuilder
        ' The text is split on single spaces, and the empty words left by repeated, leading or
        ' trailing spaces are dropped.
        Dim Words() As String = Str.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        Dim i As Integer = 0
        Dim WasQuotationMark As Boolean = False
        With Sb
            While i < Words.Length
                If i <> 0 Then
                    If WasQuotationMark Then
                        With Words
                            ' No near is added when either neighbouring word is a lone double
                            ' quote. For example, a quote, red, box and a quote, each separated by
                            ' spaces, give "red near box".
                            If (Not (Words(i - 1) = """") And Not (Words(i) = """")) Then
                                Sb.Append(" near ")
                            End If
                        End With
                    Else
                        Select Case ContainsType
                            Case EnumCondition_And_Or.And_
                                Sb.Append(" And ")
                            Case EnumCondition_And_Or.OR_
                                Sb.Append(" Or ")
                        End Select
                    End If
                End If
                ' A word with an odd number of double quotes switches phrase mode on or off. Inside a
                ' phrase, words are joined with " near " instead of the and/or joiner. For
                ' example, "red box" in quotes gives "red near box", while red box without quotes
                ' and with And_ gives "red And box".
                If (Words(i).Length - Words(i).Replace("""", "").Length) Mod 2 = 1 Then If WasQuotationMark Then WasQuotationMark = False Else WasQuotationMark = True
                ' The word is appended with its quote characters, so the output keeps the phrase
                ' quotes, as in "red near box".
                Sb.Append(Words(i))
                i += 1
            End While
        End With

        Return Sb.ToString
    End Function
#Region "Strip No Noise Words"
    ''' <summary>
    ''' Removes common English words, single letters and single digits, matched as whole words
    ''' without regard to case, then collapses runs of whitespace and trims. For example, The red
    ''' box is a gift gives red box gift.
    ''' </summary>
    Public Function StripNoiseWords(ByVal s As String) As String
        Dim word As String = "\s?\b(?:about|1|after|2|all|also|3|an|4|and|5|another|6|any|7|are|8|as|9|" + _
      "at|0|be|$|because|been|before|being|between|both|but|by|came|can|come|could|did|do|does|each|" + _
      "else|for|from|get|got|has|had|he|have|her|here|him|himself|his|how|if|in|into|is|it|its|just|" + _
      "like|make|many|me|might|more|most|much|must|my|never|no|now|of|on|only|or|other|our|out|over|" + _
      "re|said|same|see|should|since|so|some|still|such|take|than|that|the|their|them|then|there|these|" + _
      "they|this|those|through|to|too|under|up|use|very|want|was|way|we|well|were|what|when|where|" + _
      "which|while|who|will|with|would|you|your|a|b|c|d|e|f|g|h|i|j|k|l|m|n|o|p|q|r|s|t|u|v|w|x|y|z" + _
      ")\b\s?"
        Dim noiseLess As String = System.Text.RegularExpressions.Regex.Replace(s, word, " ", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        noiseLess = System.Text.RegularExpressions.Regex.Replace(noiseLess, "\s+", " ")
        Return noiseLess.Trim
    End Function
#End Region
#End Region
#Region "Dispose"
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Only the cached record is released. Connections are opened and closed within each
        ' method, so none is held here.
        If Not Me.disposedValue Then
            Me.DataObj = Nothing
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        ' Tells the runtime not to run a finalizer for this object, whose cleanup has already been
        ' done.
        GC.SuppressFinalize(Me)
    End Sub
#End Region
#End Region
#Region "functions"
    ''' <summary>
    ''' Shared lookup that takes its own connection string. Returns the Serial of the first row the
    ''' query returns whose code equals AccountCode, or 0 when none matches or any error occurs, so
    ''' a 0 result does not tell a missing code from a failure.
    ''' </summary>
    Public Shared Function GetSafeAccountID_ViaCode(ByVal AccountCode As String, ByVal DBConnString As String) As Integer

        Dim SafeAccountID As Integer

        Using Con As New SqlConnection(DBConnString)
            Try
                Using Da As New SqlDataAdapter("select serial from safes where code=@code", Con)
                    With Da.SelectCommand.Parameters
                        .AddWithValue("@code", AccountCode)
                    End With
                    Dim Dt As New DataTable("D")
                    Try
                        Da.Fill(Dt)
                        If Dt.Rows.Count = 0 Then
                            SafeAccountID = 0
                        Else
                            ' The serial value is converted to Integer implicitly.
                            SafeAccountID = Dt.Rows(0).Item("serial")
                        End If

                    Finally
                        If Not IsNothing(Dt) Then Dt.Dispose()
                    End Try
                End Using
            Catch ex As Exception
                LogError(ex, " :: @SupplierAccount.SelectedLinkedMCAccounts")
                SafeAccountID = 0
            End Try
        End Using

        Return SafeAccountID

    End Function
    ''' <summary>
    ''' Deletes a safe and writes a user log entry about it in one transaction opened here, so both
    ''' happen or neither does. DeleteItem is given the transaction and so throws on refusal, and a
    ''' failing log call lands in the same Catch. Any failure rolls back and returns Error_ without
    ''' logging the error.
    ''' </summary>
    Public Function DeleteItem_LogDeleteReason(ByVal SerialToDelete_ As Integer, ByVal Scode_ As Integer, ByVal DeleteReason_ As String, ByVal SafeName_ As String) As EnumDeleteSafe

        Using Con As New SqlConnection(Me.ConStr)
            Dim DBTrans As SqlTransaction = Nothing
            Try
                Con.Open()
                DBTrans = Con.BeginTransaction()
                Me.DeleteItem(SerialToDelete_, DBTrans)
                ' The log entry records Scode_, the Safes entity type, the deleted serial, a fixed
                ' message followed by SafeName_, the Delete category, 0 and DeleteReason_, all on
                ' the same transaction.
                MCUsersLogs_DAO.AddMCUserLogInTrans_WithoutExceptionHandling(Scode_, SystemEnums.EnumEntityType.Safes, SerialToDelete_, "حذف حساب نقدية : " + SafeName_, MCUsersLogs_DAO.EnumActionCategory.Delete, 0, DeleteReason_, DBTrans)
                DBTrans.Commit()

                Con.Close()
                Return EnumDeleteSafe.Success
            Catch ex As Exception
                If Not IsNothing(DBTrans) Then DBTrans.Rollback()
                Return EnumDeleteSafe.Error_
            End Try
        End Using

    End Function
    ''' <summary>
    ''' Counts the rows that refer to a safe in three tables: guards, checks, and safemoves
    ''' excluding starting-balance moves. The result carries True and one message line per table
    ''' with a non-zero count, or False and an empty string when all three counts are 0. Nothing
    ''' here catches exceptions, so connection and query errors reach the caller.
    ''' </summary>
    Public Function HasRelatedVouchers_noExHandling(ByVal SafeAccountID_ As Integer) As SoftexEngine.OptionalParameters.OptionalString

        Using Con As New SqlConnection(Me.ConStr)

            Dim cycle As Integer = 0
            Dim HasBillsStr As String = ""
            Dim TNAccountTotalCycles As Integer = 0

            Con.Open()

            Using Cmd As New SqlCommand("select count(*) from guards where safe=@safe", Con)
                With Cmd.Parameters
                    .AddWithValue("@safe", SafeAccountID_)
                End With
                ' ExecuteScalar returns count(*) as an object, which is converted to Integer
                ' implicitly.
                Dim TGAccountTotalCycles As Integer = Cmd.ExecuteScalar()
                cycle += TGAccountTotalCycles
                If TGAccountTotalCycles > 0 Then
                    ' A new line is added only before the second and later messages, so the text
                    ' never starts with a blank line.
                    If HasBillsStr.Trim.Length > 0 Then HasBillsStr += Environment.NewLine
                    HasBillsStr += "يوجد " & TGAccountTotalCycles & " حركة حوافظ أ. قبض/دفع مرتبطة بالحساب."
                End If
            End Using

            Using Cmd As New SqlCommand("select count(*) from [checks] where safe=@safe", Con)
                With Cmd.Parameters
                    .AddWithValue("@safe", SafeAccountID_)
                End With
                Dim TWAccountTotalCycles As Integer = Cmd.ExecuteScalar()
                cycle += TWAccountTotalCycles
                If TWAccountTotalCycles > 0 Then
                    If HasBillsStr.Trim.Length > 0 Then HasBillsStr += Environment.NewLine
                    HasBillsStr += "يوجد " & TWAccountTotalCycles & "  قبض/دفع مرتبطة بالحساب."
                End If
            End Using


            ' Starting-balance moves are excluded, so a safe whose only moves are its opening
            ' balance counts as having no related moves.
            Using Cmd As New SqlCommand("select count(*) from safemoves where safe=@safe and movecode<>@movecode_startbalance", Con)
                With Cmd.Parameters
                    .AddWithValue("@safe", SafeAccountID_)
                    .AddWithValue("@movecode_startbalance", SystemEnums.EnumSafeMovesCodes.Starting_Balance)
                End With
                TNAccountTotalCycles = Cmd.ExecuteScalar()
                cycle += TNAccountTotalCycles
                If TNAccountTotalCycles > 0 Then
                    If HasBillsStr.Trim.Length > 0 Then HasBillsStr += Environment.NewLine
                    HasBillsStr += "يوجد " & TNAccountTotalCycles & " حركة إذون نقدية مرتبطة بالحساب."
                End If
            End Using

            Con.Close()
            If cycle = 0 Then
                Return New SoftexEngine.OptionalParameters.OptionalString(False, "")
            Else
                Return New SoftexEngine.OptionalParameters.OptionalString(True, HasBillsStr)
            End If

        End Using


    End Function
#End Region

End Class
