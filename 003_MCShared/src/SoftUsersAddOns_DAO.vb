' Reads and writes rows of the SoftUsersAddOns table, where each row is a Serial key with an
' Scode, a Keyname and a Keyvalue, using SQL text built at run time from EnumColumns through
' GetColumnName. GetDataTable is the shared query builder: Getfilters turns a Criteria list into
' parameterized where text, and GetSortQuery adds the ordering. The list reader, the filter-based
' delete and the advanced region all go through it. SaveData, the deletes, UpdateDataTable and the
' property setters take an optional SqlTransaction: with one they run on its connection and leave
' commit and rollback to the caller, and without one they open, use and dispose their own
' connection. DataObj caches the row that LoadItem last read, for the column properties, and
' InternalUserCache holds one Scode's key/value rows for the advanced methods.
Imports System.Text
Imports System.Data
Imports System.Data.SqlClient
''' <summary>
''' No connection is kept between calls: each method either builds a connection from ConStr or
''' borrows the connection under a passed transaction. Apart from the disposed flag, the only state
''' an instance carries is its two caches, DataObj and InternalUserCache.
''' </summary>
Public Class SoftUsersAddOns_DAO
    Inherits SoftexDAO
    Implements IDisposable


    ''' <summary>
    ''' GetColumnName maps each member to its column text. NoColumnName maps to an empty string, and
    ''' Getfilters writes no column for it.
    ''' </summary>
    Public Enum EnumColumns
        Serial = 0
        Scode = 1
        Keyname = 2
        Keyvalue = 3
        NoColumnName = 4
    End Enum


    ''' <summary>
    ''' DeleteItem returns these values, and DeleteSomeItems treats anything other than Success as a
    ''' failure.
    ''' </summary>
    Public Enum EnumDeleteSoftUsersAddOn
        Error_ = 0
        Success = 1
    End Enum

    ''' <summary>
    ''' An in-memory row. The string fields start as "", so a DBNull column read by LoadItem or
    ''' GetListDataObj leaves "" rather than Nothing, and a missing integer leaves 0.
    ''' </summary>
    Public Class SoftUsersAddOnInfo
        Public Serial As Int32
        '
        Public Scode As Int32
        '
        Public Keyname As String = ""
        '
        Public Keyvalue As String = ""

    End Class

    Public Class Criteria
        ''' <summary>
        ''' Assigning Nothing to an enum gives its zero member, so a Criteria built with the empty
        ''' constructor targets Serial until ColName is set.
        ''' </summary>
        Public ColName As EnumColumns = Nothing
        Public DataType As EnumDataType = Nothing
        ''' <summary>
        ''' How KeyValue is read depends on DataType: Getfilters casts it to RangeInfo for
        ''' RangeValues, calls ToString for Txt, applies CInt for Int, and passes it to
        ''' GetSerialsStrFromList for ListOfInteger.
        ''' </summary>
        Public KeyValue As Object = New Object
        Public Operation As EnumOperation = Nothing
        Public ConditionType As EnumCondition_And_Or = Nothing
        Public Position As EnumConditionPosition = Nothing
        ''' <summary>
        ''' Read only for Txt criteria with the Contains operation, where it becomes the connector
        ''' that GetSearchQuery puts between words.
        ''' </summary>
        Public ContainsType As EnumCondition_And_Or

        Public Sub New()
        End Sub

        ''' <summary>
        ''' The optional arguments default to an And_ connector with no brackets, so a criterion
        ''' joins the previous condition with " and ".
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
    ''' GetSortQuery turns each entry into "[column]", followed by " desc" when IsDesc is set, in
    ''' list order.
    ''' </summary>
    Public Class SortColumn
        Public Column As EnumColumns = Nothing
        Public IsDesc As Boolean = False

        Public Sub New(ByVal Col As EnumColumns, Optional ByVal IsDescending As Boolean = False)
            Column = Col
            IsDesc = IsDescending
        End Sub
    End Class

    Public Class SalesRelatedEnums

        ''' <summary>
        ''' The enum's number is put into the key text. For example,
        ''' Sales_MaximumItemPriceDiscountPrecentage_SalesInvoice (2) gives "SR_2#P".
        ''' </summary>
        Public Shared Function GetKeyName(ByVal Key_ As EnumKeyName) As String
            Return "SR_" & CInt(Key_) & "#P"
        End Function

        ''' <summary>
        ''' Because GetKeyName uses the numeric value, renumbering a member changes the string it
        ''' produces.
        ''' </summary>
        Public Enum EnumKeyName As Integer
            Sales_MaximumDocumentDiscountPrecentage_SalesInvoice = 0
            Sales_MaximumDocumentDiscountPrecentage_InnerSales = 1
            Sales_MaximumItemPriceDiscountPrecentage_SalesInvoice = 2
            Sales_MaximumItemPriceDiscountPrecentage_InnerSale = 3
        End Enum
    End Class

    ''' <summary>
    ''' Holds the last row loaded by LoadItem; the Scode, Keyname and Keyvalue setters update it when
    ''' it holds their Serial, and their getters read it.
    ''' </summary>
    Private DataObj As SoftUsersAddOnInfo = Nothing

    ''' <summary>
    ''' Every method here that opens its own connection uses ConStr.
    ''' </summary>
    Public Sub New(ByVal _ConStr As String, ByVal _DBName As String)
        MyBase.New(_ConStr, _DBName)
    End Sub


    ''' <summary>
    ''' When no row matches, this returns a fresh object whose Serial stays 0, because Serial is set
    ''' only inside the Read branch. When the query throws, it returns Nothing. With
    ''' UpdateInternalObj, DataObj is replaced by either result. For example, LoadItem(7) with no
    ''' row 7 caches an object with Serial 0, so a later property read for 7 loads again.
    ''' </summary>
    Public Function LoadItem(ByVal Serial As Int32, Optional ByVal UpdateInternalObj As Boolean = True) As SoftUsersAddOnInfo

        Dim DObj As New SoftUsersAddOnInfo
        Dim DReader As SqlDataReader
        Using DConn As New SqlConnection(ConStr)
            ' The reader below reads columns by name, so this select does not depend on column
            ' order.
            Using DCmd As New SqlCommand("select * from [SoftUsersAddOns] where [" & GetColumnName(EnumColumns.Serial) & "]=@Serial", DConn)
                DCmd.Parameters.AddWithValue("@Serial", Serial)
                Try
                    DConn.Open()
                    DReader = DCmd.ExecuteReader
                    ' Serial is the key, so at most one row is read. The object's Serial is copied
                    ' from the argument, not from the reader.
                    If DReader.Read Then
                        '
                        DObj.Serial = Serial
                        If Not IsDBNull(DReader(GetColumnName(EnumColumns.Scode))) Then DObj.Scode = DReader(GetColumnName(EnumColumns.Scode))
                        '
                        If Not IsDBNull(DReader(GetColumnName(EnumColumns.Keyname))) Then DObj.Keyname = DReader(GetColumnName(EnumColumns.Keyname))
                        '
                        If Not IsDBNull(DReader(GetColumnName(EnumColumns.Keyvalue))) Then DObj.Keyvalue = DReader(GetColumnName(EnumColumns.Keyvalue))
                        '
                    End If
                    ' The reader is closed before the connection. The Using blocks dispose both
                    ' again on an exception.
                    DReader.Close()
                    DReader = Nothing
                    DConn.Close()
                Catch ex As Exception
                    ' The error is logged and the result becomes Nothing, which the property
                    ' getters hand to CheckLoaded.
                    LogError(ex, " :: SoftUsersAddOns.LoadItem")
                    DObj = Nothing
                End Try
            End Using
        End Using

        If UpdateInternalObj Then
            DataObj = DObj
        End If

        Return DObj
    End Function


    ''' <summary>
    ''' A Serial of 0 inserts a new row, and any other value updates that row. DBTrans is ByRef but
    ''' is never reassigned here.
    ''' </summary>
    Public Function SaveData(ByVal Serial As Int32, ByVal Scode As Int32, ByVal Keyname As String, ByVal Keyvalue As String, Optional ByRef DBTrans As SqlTransaction = Nothing) As SaveResult

        Dim ResultObj As New SaveResult
        Dim DConn As SqlConnection = Nothing
        Dim IsTrans As Boolean = False

        ' With a transaction, its connection is already open and is used as it is. Without one, a
        ' new connection is opened here and disposed in Finally.
        If IsNothing(DBTrans) Then
            DConn = New SqlConnection(ConStr)
        Else
            DConn = DBTrans.Connection
            IsTrans = True
        End If

        Dim CmdTxt As New StringBuilder
        If Serial = 0 Then
            ' The output parameter @newcode receives @@identity, and this is how the new Serial
            ' comes back to the caller.
            CmdTxt.Append("Insert Into SoftUsersAddOns ([").Append(GetColumnName(EnumColumns.Scode)).Append("],[").Append(GetColumnName(EnumColumns.Keyname)).Append("],[").Append(GetColumnName(EnumColumns.Keyvalue)).Append("]) Values (@Scode,@Keyname,@Keyvalue) set @newcode=@@identity")
        Else
            ' The affected-row count is not read, so an update whose Serial matches no row still
            ' finishes as Success.
            CmdTxt.Append("UPDATE SoftUsersAddOns SET [").Append(GetColumnName(EnumColumns.Scode)).Append("]= @Scode,[").Append(GetColumnName(EnumColumns.Keyname)).Append("]= @Keyname,[").Append(GetColumnName(EnumColumns.Keyvalue)).Append("]= @Keyvalue where Serial=@Serial")
        End If

        Using DCmd As New SqlCommand(CmdTxt.ToString, DConn)
            CmdTxt = Nothing
            DCmd.CommandType = CommandType.Text
            With DCmd.Parameters
                ' All five parameters are added for either statement, and SQL Server accepts
                ' parameters that the text does not reference.
                .AddWithValue("@" & GetColumnName(EnumColumns.Serial), Serial)
                .AddWithValue("@" & GetColumnName(EnumColumns.Scode), Scode)
                .AddWithValue("@" & GetColumnName(EnumColumns.Keyname), Keyname)
                .AddWithValue("@" & GetColumnName(EnumColumns.Keyvalue), Keyvalue)
                .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output
            End With
            ' A command on a connection that has a pending transaction must be enlisted in it,
            ' otherwise ExecuteNonQuery throws.
            If IsTrans Then DCmd.Transaction = DBTrans
            Try
                If Not IsTrans Then DConn.Open()
                DCmd.ExecuteNonQuery()
                ' For an insert, Serial is replaced by the output value. For example, a new
                ' identity of 42 makes the result Finish(42, Success).
                If Serial = 0 Then Serial = DCmd.Parameters("@newcode").Value
                If Not IsTrans Then DConn.Close()
                ResultObj.Finish(Serial, Result.Success, "")
            Catch exSQLX As SqlException
                LogError(exSQLX, " ::SoftUsersAddOns.SaveData")
                ' SQL Server error 2601 is a duplicate key in a unique index, and it maps to
                ' SavedBefore. All other failures give Error_. Both report serial 0, and inside a
                ' transaction neither is rethrown, so callers must check the result.
                If exSQLX.Number = 2601 Then
                    ResultObj.Finish(0, Result.SavedBefore, "")
                Else
                    ResultObj.Finish(0, Result.Error_, "")
                End If
            Catch ex As Exception
                LogError(ex, " ::SoftUsersAddOns.SaveData")
                ResultObj.Finish(0, Result.Error_, "")
            Finally
                ' Only a connection created here is disposed. A borrowed transaction connection
                ' stays open for its owner.
                If Not IsTrans Then DConn.Dispose()
            End Try
        End Using

        Return ResultObj

    End Function

    ''' <summary>
    ''' Outside a transaction a failure returns Error_. Inside one it throws a message-less
    ''' exception, so the caller's rollback path runs. Deleting a Serial that does not exist still
    ''' returns Success.
    ''' </summary>
    Public Function DeleteItem(ByVal Serial As Int32, Optional ByRef DBTrans As SqlTransaction = Nothing) As EnumDeleteSoftUsersAddOn

        ' A new enum value is its zero member, Error_, so the result stays Error_ unless the
        ' delete completes.
        Dim ReturnValue As New EnumDeleteSoftUsersAddOn
        Dim DConn As SqlConnection = Nothing
        Dim IsTrans As Boolean = False

        If IsNothing(DBTrans) Then
            DConn = New SqlConnection(ConStr)
        Else
            DConn = DBTrans.Connection
            IsTrans = True
        End If


        Using DCmd As New SqlCommand("DELETE FROM SoftUsersAddOns WHERE Serial=@Serial", DConn)
            DCmd.CommandType = CommandType.Text
            With DCmd.Parameters
                .AddWithValue("@Serial", Serial)
            End With
            Try
                ' Only the owned connection is opened, and the borrowed one is enlisted instead.
                If IsTrans Then
                    DCmd.Transaction = DBTrans
                Else
                    DConn.Open()
                End If
                DCmd.ExecuteNonQuery()
                If Not IsTrans Then DConn.Close()
                ReturnValue = EnumDeleteSoftUsersAddOn.Success
            Catch ex As Exception
                LogError(ex, " ::SoftUsersAddOns.DeleteItem")
                If IsTrans Then
                    ' The exception carries no message or inner exception. The cause is only in
                    ' the log written just above.
                    Throw New Exception
                Else
                    ReturnValue = EnumDeleteSoftUsersAddOn.Error_
                End If
            Finally
                If Not IsTrans Then DConn.Dispose()
            End Try
        End Using

        Return ReturnValue

    End Function

    ''' <summary>
    ''' With no transaction passed, this opens a connection and starts its own transaction, so all
    ''' deletes commit together or roll back together. DBTrans is ByRef, so the caller's variable
    ''' holds that transaction during the call and Nothing again after it. An empty list commits
    ''' nothing and returns True.
    ''' </summary>
    Public Function DeleteSomeItems(ByVal Serials As List(Of Int32), Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean

        Dim ReturnValue As Boolean = False
        Dim DConn As SqlConnection = Nothing
        Dim IsTrans As Boolean = False

        If IsNothing(DBTrans) Then
            DConn = New SqlConnection(ConStr)
        Else
            DConn = DBTrans.Connection
            IsTrans = True
        End If

        Try
            If Not IsTrans Then
                DConn.Open()
                DBTrans = DConn.BeginTransaction
            End If

            ' Serials loop
            For Each FieldValue As Int32 In Serials
                ' Under the transaction, DeleteItem throws on failure. The check also covers a
                ' non-Success return, and both paths reach the Catch and the rollback.
                If DeleteItem(FieldValue, DBTrans) <> EnumDeleteSoftUsersAddOn.Success Then Throw New Exception
            Next


            ' The commit happens only after every serial has been deleted, so one failure leaves
            ' none deleted.
            If Not IsTrans Then
                DBTrans.Commit()
                DConn.Close()
            End If
            ReturnValue = True
        Catch ex As Exception
            LogError(ex, " ::SoftUsersAddOns.DeleteSomeItems")
            ReturnValue = False
            ' Inside a caller's transaction nothing is rolled back here. The caller gets an
            ' exception and owns the rollback.
            If IsTrans Then
                Throw New Exception
            Else
                ' DBTrans is still Nothing if Open or BeginTransaction failed, so there is nothing
                ' to roll back.
                If Not IsNothing(DBTrans) Then DBTrans.Rollback()
            End If
        Finally
            If Not IsTrans Then
                DBTrans = Nothing
                DConn.Dispose()
            End If
        End Try


        Return ReturnValue

    End Function

    ''' <summary>
    ''' First selects the Serial of every row that matches Filters, then deletes those serials
    ''' through the list overload. When nothing matches, the list is empty and the result is True.
    ''' With a caller transaction, both the select and the deletes run on it.
    ''' </summary>
    Public Function DeleteSomeItems(ByVal Filters As List(Of Criteria), Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean

        Dim ReturnValue As Boolean = False
        Dim Cols As New List(Of EnumColumns)
        Cols.Add(EnumColumns.Serial)
        Dim Serials As New List(Of Int32)
        ' Outside a transaction a failed query leaves the DataSet with no tables, and nothing is
        ' deleted. Inside a transaction GetDataTable rethrows.
        Dim Ds As DataSet = GetDataTable(Cols, Filters, , , , , , DBTrans)
        If Ds.Tables.Count = 0 Then Return False
        For Each DRow As DataRow In Ds.Tables(0).Rows
            ' The Serial column value is converted implicitly to Int32.
            Serials.Add(DRow(GetColumnName(EnumColumns.Serial)))
        Next

        If DeleteSomeItems(Serials, DBTrans) Then
            ReturnValue = True
        End If
        Return ReturnValue

    End Function

    ''' <summary>
    ''' With paging off, this builds one select, such as "select  top 10 Keyname From
    ''' [SoftUsersAddOns] where Serial&lt;&gt;0 ..." for ResultsCount 10. With paging on, it builds
    ''' two statements, and the DataSet gets the page as d0 and the total as d1. Getfilters' text
    ''' follows "Serial&lt;&gt;0 ", so the first criterion's connector joins it to that condition.
    ''' </summary>
    Public Function GetDataTable(ByVal Cols As List(Of EnumColumns),
                                  ByVal Filters As List(Of Criteria),
                                  Optional ByVal RowNumber As RangeInfo = Nothing,
                                  Optional ByVal ResultsCount As Integer = 0,
                                  Optional ByVal SortColumns As List(Of SortColumn) = Nothing,
                                  Optional ByVal RandomResults As Boolean = False,
                                  Optional ByVal GroupBy As List(Of EnumColumns) = Nothing,
                                  Optional ByRef DBTrans As SqlTransaction = Nothing) As DataSet
      Dim DTable As New DataSet("D")
      Dim DConn As SqlConnection = Nothing

        '

        Dim QryTxt As New StringBuilder
        Dim Params As New List(Of SqlParameter)

        ' Paging is on only when a RangeInfo is given and its Enable is set. Otherwise RowNumber
        ' is ignored.
        Dim IsRowNumber As Boolean = False
        If Not IsNothing(RowNumber) Then
            If RowNumber.Enable Then IsRowNumber = True
        End If

        With QryTxt
            If IsRowNumber Then
                .Append("with tbl as (select ")
            Else
                .Append("select ")
                ' Without paging, TOP goes on this select. With paging, it goes on the outer
                ' select over the CTE instead.
                If ResultsCount > 0 Then .Append(" top ").Append(ResultsCount).Append(" ")
            End If
            ' Each column is followed by a comma. With paging, that comma separates the last
            ' column from Row_number(). Without paging, the trailing comma is removed further
            ' down.
            For Each Col As EnumColumns In Cols
                .Append(GetColumnName(Col)).Append(",")
            Next
            If IsRowNumber Then
                .Append("Row_number() over ( order by ")

                Dim SortOk As Boolean = True
                If Not IsNothing(SortColumns) Then
                    If SortColumns.Count > 0 Then
                        ' GetSortQuery returns text such as " order by [Keyname] desc,[Serial]",
                        ' and stripping its prefix leaves "[Keyname] desc,[Serial]" for the OVER
                        ' clause. With paging, RandomResults takes effect only here, when sort
                        ' columns are given.
                        .Append(GetSortQuery(SortColumns, RandomResults).Substring(" order by ".Length))
                    Else
                        SortOk = False
                    End If
                Else
                    SortOk = False
                End If
                If Not SortOk Then
                    ' EnumColumns has a Serial member, so unsorted paging orders by serial. The
                    ' Cols(0) fallback applies only when a group by leaves serial out.
                    Dim ColNames As String() = System.Enum.GetNames(GetType(EnumColumns))
                    For i As Int32 = 0 To ColNames.Length - 1
                        If ColNames(i).ToLower = "serial" AndAlso (IsNothing(GroupBy) OrElse GroupBy.Count = 0 OrElse GroupBy.Contains(EnumColumns.Serial)) Then
                            .Append("serial")
                            SortOk = True
                            Exit For
                        End If
                    Next
                    ' Reached only when a non-empty GroupBy leaves out Serial. Cols(0) then orders
                    ' the row numbers.
                    If Not SortOk Then
                        .Append(GetColumnName(Cols(0)))
                    End If
                End If
                .Append(") as 'RowNumber'")
            Else
                ' Drops the trailing comma of the last column when there is no Row_number column.
                .Remove(.Length - 1, 1)
            End If
            ' The condition "Serial<>0" is always present, so the filters can begin with a
            ' connector.
            .Append(" From [SoftUsersAddOns] where ").Append(GetColumnName(EnumColumns.Serial)).Append("<>0 ")
            ' Getfilters adds its parameters to Params, and they are attached to the command
            ' below.
            .Append(Getfilters(Filters, Params))
            ' Group by sits inside the CTE when paging is on. Cols must then hold only grouped
            ' columns, or SQL Server rejects the query.
            If Not IsNothing(GroupBy) AndAlso GroupBy.Count > 0 Then
                .Append(" Group by ")
                For Each E As EnumColumns In GroupBy
                    .Append(GetColumnName(E)).Append(",")
                Next
                .Remove(.Length - 1, 1)
            End If
            ' Without paging, the order comes last. With paging, the OVER clause already fixes the
            ' order and the outer select sorts by RowNumber.
            If Not IsRowNumber Then
                .Append(GetSortQuery(SortColumns, RandomResults))
            Else
                .Append(")select ")
                ' For Cols {Keyname}, no sort and range 11..20 the text becomes "with tbl as
                ' (select Keyname,Row_number() over ( order by serial) as 'RowNumber' From
                ' [SoftUsersAddOns] where Serial<>0 )select  * from tbl where RowNumber between 11
                ' and 20 order by RowNumber;". The same CTE then follows, ending in "count(*) as
                ' RowsCount from tbl". The CTE is repeated because a CTE is visible only to the
                ' statement right after it.
                Dim TempX As String = QryTxt.ToString
                ' With paging, TOP limits the rows taken from the requested range.
                If ResultsCount > 0 Then
                    .Append(" top ").Append(ResultsCount)
                End If
                .Append(" * from tbl")
                ' FromValue and ToValue go through CInt and are written into the text as literals.
                If RowNumber.Enable Then
                    .Append(" where RowNumber between ").Append(CInt(RowNumber.FromValue)).Append(" and ").Append(CInt(RowNumber.ToValue))
                End If
                .Append(" order by RowNumber")
                ' The copied CTE text ends in "select " and receives "count(*) as RowsCount from
                ' tbl". This counts every row the CTE yields, not just the page.
                .Append(";").Append(TempX).Append(" count(*) as RowsCount from tbl")
                TempX = Nothing
            End If
        End With


        ' With a transaction, the command runs on that transaction's connection.
        If IsNothing(DBTrans) Then
            DConn = New SqlConnection(ConStr)
        Else
            DConn = DBTrans.Connection
        End If

        ' The connection is not opened here. SqlDataAdapter.Fill opens a closed connection and
        ' closes it again, and it leaves an already open one as it is.
        Dim DCmd As New SqlCommand(QryTxt.ToString, DConn)
        Try
            QryTxt = Nothing

            ' Each parameter is moved to the command, and Params is then cleared and dropped.
            If Params.Count > 0 Then
                For Each PRow As SqlParameter In Params
                    DCmd.Parameters.Add(PRow)
                Next
                Params.Clear()
            End If
            Params = Nothing

            If Not IsNothing(DBTrans) Then DCmd.Transaction = DBTrans
            Using DAdapter As New SqlDataAdapter(DCmd)
                Try
                    ' A batch with two selects fills two tables. The loop renames them d0 and d1
                    ' in order.
                    DAdapter.Fill(DTable)
                    For TablesCounter As Int32 = 0 To DTable.Tables.Count - 1
                        DTable.Tables(TablesCounter).TableName = "d" & TablesCounter
                    Next
                Catch ex As Exception
                    LogError(ex, " ::SoftUsersAddOns.GetDataTable")
                    ' Outside a transaction the error is only logged, and the DataSet is returned
                    ' as Fill left it. Inside one it is rethrown with the full exception text as
                    ' its message.
                    If Not IsNothing(DBTrans) Then
                        Throw New Exception(ex.ToString)
                    End If
                End Try
            End Using
        Finally
            ' The command is disposed whether Fill succeeds or throws.
            If Not DCmd Is Nothing Then DirectCast(DCmd, IDisposable).Dispose()
        End Try

      Return DTable
    End Function

    ''' <summary>
    ''' Sends each changed row of Tablex to the table: Added rows are inserted, Modified rows are
    ''' updated by PrimaryColumn, and Deleted rows are removed by Serial. All of this happens in one
    ''' transaction, the caller's or its own. Every name in Columns, plus PrimaryColumn and Serial,
    ''' must exist as a column of Tablex.
    ''' </summary>
    Public Function UpdateDataTable(ByRef Tablex As DataTable, ByVal Columns As List(Of EnumColumns), ByVal PrimaryColumn As EnumColumns, Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean

        ' For Columns {Scode, Keyname} and PrimaryColumn Serial, the two texts become "Insert Into
        ' SoftUsersAddOns ([Scode],[Keyname]) values (@Scode,@Keyname); set @newcode=@@identity"
        ' and "Update SoftUsersAddOns set Scode=@Scode,Keyname=@Keyname where Serial=@Serial".
        Dim CmdTxtInsert As New StringBuilder
        CmdTxtInsert.Append("Insert Into SoftUsersAddOns (")
        Dim CmdTxtUpdate As New StringBuilder
        CmdTxtUpdate.Append("Update SoftUsersAddOns set ")
        Dim TempClmns As New StringBuilder
        For Each MyEnum As EnumColumns In Columns
            CmdTxtInsert.Append("[").Append(GetColumnName(MyEnum)).Append("]").Append(",")

            ' A comma is written before every parameter name except the first, so no trailing
            ' comma needs removing.
            If TempClmns.Length <> 0 Then TempClmns.Append(",")
            TempClmns.Append("@").Append(GetColumnName(MyEnum))

            CmdTxtUpdate.Append(GetColumnName(MyEnum)).Append("=@").Append(GetColumnName(MyEnum)).Append(",")

        Next
        ' Removes the comma after the last bracketed column. The same is done for the update text
        ' two lines below.
        CmdTxtInsert.Remove(CmdTxtInsert.Length - 1, 1)
        CmdTxtInsert.Append(") values (").Append(TempClmns.ToString).Append("); set @newcode=@@identity")
        TempClmns = Nothing
        CmdTxtUpdate.Remove(CmdTxtUpdate.Length - 1, 1)
        CmdTxtUpdate.Append(" where ").Append(GetColumnName(PrimaryColumn)).Append("=@").Append(GetColumnName(PrimaryColumn))

        Dim ReturnValue As Boolean = False
        Dim DConn As SqlConnection = Nothing
        Dim IsTrans As Boolean = False

        ' Same ownership rule as DeleteSomeItems: without a caller transaction, a new connection
        ' and transaction are created and assigned to the ByRef DBTrans.
        If IsNothing(DBTrans) Then
            DConn = New SqlConnection(ConStr)
        Else
            DConn = DBTrans.Connection
            IsTrans = True
        End If

        Using DCmd As New SqlCommand("", DConn)

            Try

                If Not IsTrans Then
                    DConn.Open()
                    DBTrans = DConn.BeginTransaction
                End If
                ' Set for every command, because either path leaves a transaction pending on the
                ' connection.
                DCmd.Transaction = DBTrans

                For Each DRow As DataRow In Tablex.Rows
                    ' Rows that are Unchanged or Detached fall to Case Else and are skipped.
                    Select Case DRow.RowState
                        Case DataRowState.Added, DataRowState.Modified
                            If DRow.RowState = DataRowState.Added Then
                                DCmd.CommandText = CmdTxtInsert.ToString
                            Else
                                DCmd.CommandText = CmdTxtUpdate.ToString
                            End If

                            With DCmd.Parameters
                                ' Parameters are cleared for each row, so values and names from
                                ' the previous row or statement do not carry over.
                                .Clear()
                                For Each ColName As EnumColumns In Columns
                                    .AddWithValue("@" & GetColumnName(ColName), DRow(GetColumnName(ColName)))
                                Next

                                If DRow.RowState = DataRowState.Added Then
                                    ' Only the insert text sets @newcode, so only inserts get the
                                    ' output parameter.
                                    .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output
                                Else
                                    ' The update's where clause reads the key value from the row
                                    ' under PrimaryColumn's name.
                                    .AddWithValue("@" & GetColumnName(PrimaryColumn), DRow(GetColumnName(PrimaryColumn)))
                                End If
                            End With

                            DCmd.ExecuteNonQuery()
                            ' The new identity is written into the row's Serial column.
                            ' AcceptChanges is not called, so the row states stay as they were
                            ' after the method returns.
                            If DRow.RowState = DataRowState.Added Then
                                DRow(GetColumnName(EnumColumns.Serial)) = DCmd.Parameters("@newcode").Value
                            End If

                        Case DataRowState.Deleted
                            ' A deleted row exposes only its Original version, which gives its
                            ' Serial, whatever PrimaryColumn is. Inside the transaction DeleteItem
                            ' throws on failure, which triggers the rollback below or reaches the
                            ' caller.
                            DeleteItem(DRow(GetColumnName(EnumColumns.Serial), DataRowVersion.Original), DBTrans)
                        Case Else

                    End Select
                Next

                ' The commit runs after every row has been processed. A failure on any row rolls
                ' back all of them.
                If Not IsTrans Then
                    DBTrans.Commit()
                    DConn.Close()
                End If
                ReturnValue = True
            Catch ex As Exception
                LogError(ex, " ::SoftUsersAddOns.UpdateDataTable")
                ReturnValue = False
                ' As in DeleteSomeItems, a caller's transaction is not rolled back here. The
                ' caller receives the exception.
                If IsTrans Then
                    Throw New Exception
                Else
                    If Not IsNothing(DBTrans) Then DBTrans.Rollback()
                End If
            Finally
                ' The ByRef DBTrans is reset, so the caller never keeps a reference to a
                ' transaction created and ended here.
                If Not IsTrans Then
                    DBTrans = Nothing
                    DConn.Dispose()
                End If
            End Try

        End Using
        Return ReturnValue

    End Function

    ''' <summary>
    ''' Runs GetDataTable without a transaction or random order and maps each row of table d0 to a
    ''' SoftUsersAddOnInfo. Fields whose columns are not in Cols keep their defaults. With paging,
    ''' the count table is ignored.
    ''' </summary>
    Public Function GetListDataObj(ByVal Cols As List(Of EnumColumns),
                                    ByVal Filters As List(Of Criteria),
                                    Optional ByVal RowNumber As RangeInfo = Nothing,
                                    Optional ByVal ResultsCount As Int32 = 0,
                                    Optional ByVal SortColumns As List(Of SortColumn) = Nothing,
                                    Optional ByVal GroupBy As List(Of EnumColumns) = Nothing) As List(Of SoftUsersAddOnInfo)

        Dim ListReturn As New List(Of SoftUsersAddOnInfo)
        Try
            ' If the query fails, the DataSet has no tables, so Tables(0) throws. The Catch then
            ' turns that into a Nothing result.
            For Each DRow As DataRow In GetDataTable(Cols, Filters, RowNumber, ResultsCount, SortColumns, , GroupBy).Tables(0).Rows
                Dim DReader As New SoftUsersAddOnInfo
                For Each Item As EnumColumns In Cols

                    ' NoColumnName matches no case here and sets nothing.
                    Select Case Item
                        Case EnumColumns.Serial
                            If Not IsDBNull(DRow(GetColumnName(Item))) Then DReader.Serial = DRow(GetColumnName(Item))
                        Case EnumColumns.Scode
                            If Not IsDBNull(DRow(GetColumnName(Item))) Then DReader.Scode = DRow(GetColumnName(Item))
                        Case EnumColumns.Keyname
                            If Not IsDBNull(DRow(GetColumnName(Item))) Then DReader.Keyname = DRow(GetColumnName(Item))
                        Case EnumColumns.Keyvalue
                            If Not IsDBNull(DRow(GetColumnName(Item))) Then DReader.Keyvalue = DRow(GetColumnName(Item))
                    End Select
                Next

                ListReturn.Add(DReader)
            Next
        Catch ex As Exception
            LogError(ex, " :: SoftUsersAddOns.GetListDataObj")
            ListReturn = Nothing
        End Try

        Return ListReturn

    End Function

    ''' <summary>
    ''' Builds the object from the arguments only, with no database access and no change to DataObj.
    ''' </summary>
    Public Function GetObject(ByVal Serial As Int32, ByVal Scode As Int32, ByVal Keyname As String, ByVal Keyvalue As String) As SoftUsersAddOnInfo

        Dim DReader As New SoftUsersAddOnInfo
        With DReader
            .Serial = Serial
            .Scode = Scode
            .Keyname = Keyname
            .Keyvalue = Keyvalue
        End With

        Return DReader

    End Function


    ''' <summary>
    ''' An indexed property: Serial picks the row. UpdateDB writes the column, UpdateInternalObj
    ''' updates DataObj, and DBTrans enlists the write. Setting it with UpdateDB False changes only
    ''' the cache, and only when the cache holds that Serial.
    ''' </summary>
    Public Property Scode(Serial As Int32, Optional UpdateDB As Boolean = True, Optional UpdateInternalObj As Boolean = True, Optional DBTrans As SqlTransaction = Nothing) As Int32
        Get
            ' DataObj answers only when it holds the Serial passed. Otherwise LoadItem runs, which
            ' also caches the loaded row.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Scode
            Else
                ' LoadItem returns Nothing when the query fails, and CheckLoaded then throws
                ' instead of returning a default.
                Return CheckLoaded(LoadItem(Serial), Serial).Scode
            End If
        End Get
        Set(ByVal value As Int32)
            ' A failed update is thrown on with its cause, after logging when outside a
            ' transaction, and the cache is not touched.
            If UpdateDB Then
                Dim ColName_ As String = GetColumnName(EnumColumns.Scode)
                Dim CmdTxt As New StringBuilder("Update SoftUsersAddOns set ")
                ' Serial is an Int32 written as a literal, while the new value is a parameter. For
                ' Serial 7 the text is "Update SoftUsersAddOns set [Scode]=@Scode where Serial=7".
                CmdTxt.Append("[").Append(ColName_).Append("]=@").Append(ColName_).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim DConn As SqlConnection = Nothing
                Dim IsTrans As Boolean = False

                ' Same connection ownership as SaveData: use the transaction's connection, or open
                ' and dispose a new one.
                If IsNothing(DBTrans) Then
                    DConn = New SqlConnection(ConStr)
                Else
                    DConn = DBTrans.Connection
                    IsTrans = True
                End If

                Using DCmd As New SqlCommand(CmdTxt.ToString, DConn)
                    CmdTxt = Nothing
                    DCmd.Parameters.AddWithValue("@" & ColName_, value)
                    Try
                        If IsTrans Then
                            DCmd.Transaction = DBTrans
                        Else
                            DConn.Open()
                        End If
                        DCmd.ExecuteNonQuery()
                        ' An update that matches no row raises nothing, so setting a missing
                        ' Serial passes silently.
                        If Not IsTrans Then DConn.Close()
                    Catch ex As Exception
                        If IsTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::SoftUsersAddOns.Scode")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not IsTrans Then DConn.Dispose()
                    End Try
                End Using
            End If

            ' The cache is updated only after the write succeeds and only when it already holds
            ' this Serial. No load is triggered here.
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Scode = value
            End If
        End Set

    End Property

    ''' <summary>
    ''' Works like Scode, with a string value. The value is passed as a parameter, so quotes in it
    ''' need no escaping.
    ''' </summary>
    Public Property Keyname(Serial As Int32, Optional UpdateDB As Boolean = True, Optional UpdateInternalObj As Boolean = True, Optional DBTrans As SqlTransaction = Nothing) As String
        Get
            ' Same caching rule as Scode: DataObj answers only for its own Serial.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Keyname
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Keyname
            End If
        End Get
        Set(ByVal value As String)
            ' The failure handling matches Scode's setter, with the log tag naming Keyname.
            If UpdateDB Then
                Dim ColName_ As String = GetColumnName(EnumColumns.Keyname)
                Dim CmdTxt As New StringBuilder("Update SoftUsersAddOns set ")
                CmdTxt.Append("[").Append(ColName_).Append("]=@").Append(ColName_).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim DConn As SqlConnection = Nothing
                Dim IsTrans As Boolean = False

                If IsNothing(DBTrans) Then
                    DConn = New SqlConnection(ConStr)
                Else
                    DConn = DBTrans.Connection
                    IsTrans = True
                End If

                Using DCmd As New SqlCommand(CmdTxt.ToString, DConn)
                    CmdTxt = Nothing
                    DCmd.Parameters.AddWithValue("@" & ColName_, value)
                    Try
                        If IsTrans Then
                            DCmd.Transaction = DBTrans
                        Else
                            DConn.Open()
                        End If
                        DCmd.ExecuteNonQuery()
                        If Not IsTrans Then DConn.Close()
                    Catch ex As Exception
                        If IsTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::SoftUsersAddOns.Keyname")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not IsTrans Then DConn.Dispose()
                    End Try
                End Using
            End If

            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Keyname = value
            End If
        End Set

    End Property

    ''' <summary>
    ''' Works like Scode and Keyname, for the Keyvalue column.
    ''' </summary>
    Public Property Keyvalue(Serial As Int32, Optional UpdateDB As Boolean = True, Optional UpdateInternalObj As Boolean = True, Optional DBTrans As SqlTransaction = Nothing) As String
        Get
            ' Same caching rule as Scode: DataObj answers only for its own Serial.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Keyvalue
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Keyvalue
            End If
        End Get
        Set(ByVal value As String)
            ' The failure handling matches Scode's setter, with the log tag naming Keyvalue.
            If UpdateDB Then
                Dim ColName_ As String = GetColumnName(EnumColumns.Keyvalue)
                Dim CmdTxt As New StringBuilder("Update SoftUsersAddOns set ")
                CmdTxt.Append("[").Append(ColName_).Append("]=@").Append(ColName_).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim DConn As SqlConnection = Nothing
                Dim IsTrans As Boolean = False

                If IsNothing(DBTrans) Then
                    DConn = New SqlConnection(ConStr)
                Else
                    DConn = DBTrans.Connection
                    IsTrans = True
                End If

                Using DCmd As New SqlCommand(CmdTxt.ToString, DConn)
                    CmdTxt = Nothing
                    DCmd.Parameters.AddWithValue("@" & ColName_, value)
                    Try
                        If IsTrans Then
                            DCmd.Transaction = DBTrans
                        Else
                            DConn.Open()
                        End If
                        DCmd.ExecuteNonQuery()
                        If Not IsTrans Then DConn.Close()
                    Catch ex As Exception
                        If IsTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::SoftUsersAddOns.Keyvalue")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not IsTrans Then DConn.Dispose()
                    End Try
                End Using
            End If

            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Keyvalue = value
            End If
        End Set

    End Property

    ''' <summary>
    ''' The returned names are written into SQL text and used as DataTable column names.
    ''' </summary>
    Public Function GetColumnName(ByVal Col As EnumColumns) As String
        Select Case Col
            Case EnumColumns.Serial
                Return "Serial"
            Case EnumColumns.Scode
                Return "Scode"
            Case EnumColumns.Keyname
                Return "Keyname"
            Case EnumColumns.Keyvalue
                Return "Keyvalue"
            ' The empty name lets a criterion carry no column, for example around a bracket.
            Case EnumColumns.NoColumnName
                Return ""
            ' Reached only for values outside the enum. For example, a value of 9 returns "9".
            Case Else
                Return Col.ToString
        End Select
    End Function

    ''' <summary>
    ''' Examples: {Keyname desc, Serial} gives " order by [Keyname] desc,[Serial]". Random only
    ''' gives " order by newid() ". Both together give " order by [Keyname] desc,[Serial],newid()".
    ''' Nothing with no random gives "".
    ''' </summary>
    Private Function GetSortQuery(ByVal SortCols As List(Of SortColumn), Optional ByVal RandomResults As Boolean = False) As String
        Dim Ret As New StringBuilder

        With Ret
            If Not IsNothing(SortCols) AndAlso SortCols.Count > 0 Then
                .Append(" order by ")
                For Each SCol As SortColumn In SortCols
                    .Append("[").Append(GetColumnName(SCol.Column)).Append("]").Append(IIf(SCol.IsDesc, " desc", "")).Append(",")
                Next
                ' omit the last comma
                .Remove(.Length - 1, 1)
            End If
            If RandomResults Then
                ' A non-empty Ret already starts with " order by ", so newid() only adds one more
                ' sort key.
                If Ret.Length > 0 Then
                    .Append(",").Append("newid()")
                Else
                    .Append(" order by newid() ")
                End If
            End If
        End With

        Return Ret.ToString

    End Function

    ''' <summary>
    ''' Turns Filters into the text that follows "where Serial&lt;&gt;0". Each criterion gives its
    ''' connector, an optional "(", the column, the operator, the value and an optional ")". Txt,
    ''' range and other values become parameters added to PList; Int values are written straight
    ''' into the text. For example, Criteria(Scode, Int, 5, Equal) yields " and Scode", then Equal's
    ''' operator text, then "5".
    ''' </summary>
    Private Function Getfilters(ByVal Filters As List(Of Criteria), ByRef PList As List(Of SqlParameter)) As String
        Dim Ret As New StringBuilder
        Dim BoolValid As Boolean = True

        ' A Nothing list yields "", leaving just "where Serial<>0".
        If Not IsNothing(Filters) Then
            With Ret
                BoolValid = True
                For Each ItemFilter As Criteria In Filters
                    BoolValid = True
                    ' A range whose Enable is False drops the whole criterion, including its
                    ' connector and brackets.
                    If ItemFilter.DataType = EnumDataType.RangeValues Then
                        If Not IsNothing(ItemFilter.KeyValue) Then
                            BoolValid = DirectCast(ItemFilter.KeyValue, RangeInfo).Enable
                        End If
                    End If
                    If BoolValid Then
                        ' Empty_ writes no connector, so the text joins directly onto what came
                        ' before it.
                        Select Case ItemFilter.ConditionType
                            Case EnumCondition_And_Or.And_
                                .Append(" and ")
                            Case EnumCondition_And_Or.OR_
                                .Append(" or ")
                            Case EnumCondition_And_Or.Empty_
                                ' nothing to do
                        End Select

                        ' If bracket position= OpenBracket then insert ( 
                        Select Case ItemFilter.Position
                            Case EnumConditionPosition.OpenBracket
                                .Append("(")
                        End Select

                        ' For Contains, the operation text comes before the column, so the
                        ' criterion reads as that text, then "(column, value)".
                        If ItemFilter.Operation = EnumOperation.Contains Then
                            .Append(GetOperation(ItemFilter.Operation)).Append("(")
                        End If
                        ' A criterion without a column contributes only its operator and value.
                        If ItemFilter.ColName <> EnumColumns.NoColumnName Then
                            .Append(GetColumnName(ItemFilter.ColName))
                        End If

                        Select Case ItemFilter.Operation
                            Case EnumOperation.Contains
                                .Append(", ")
                            Case EnumOperation.NO_Operation
                                ' do nothing
                            Case Else
                                .Append(GetOperation(ItemFilter.Operation))
                        End Select

                        Select Case ItemFilter.DataType
                            Case EnumDataType.Txt
                                If ItemFilter.Operation = EnumOperation.Contains Then
                                    ' The name is the column followed by its place in PList, so two
                                    ' Txt criteria on one column get two names.
                                    PList.Add(New SqlParameter("@" & GetColumnName(ItemFilter.ColName) & PList.Count, GetSearchQuery(ItemFilter.KeyValue.ToString, ItemFilter.ContainsType)))
                                Else
                                    ' The parameter name takes PList.Count before the add. For
                                    ' example, with two parameters already present this adds
                                    ' "@Keyname2", and the next line writes that same name.
                                    PList.Add(New SqlParameter("@" & GetColumnName(ItemFilter.ColName) & PList.Count, ItemFilter.KeyValue.ToString))
                                End If
                                .Append("@").Append(GetColumnName(ItemFilter.ColName)).Append(PList.Count - 1)
                            Case EnumDataType.ListOfInteger
                                ' The serial list text is written straight into the SQL.
                                .Append(GetSerialsStrFromList(ItemFilter.KeyValue))
                            Case EnumDataType.Int
                                ' CInt throws for a KeyValue that cannot be converted, and that
                                ' exception reaches GetDataTable's caller.
                                .Append(CInt(ItemFilter.KeyValue))
                            Case EnumDataType.RangeValues
                                If BoolValid Then
                                    Dim Temprng As RangeInfo = ItemFilter.KeyValue
                                    PList.Add(New SqlParameter("@" & GetColumnName(ItemFilter.ColName) & PList.Count, Temprng.FromValue))
                                    PList.Add(New SqlParameter("@" & GetColumnName(ItemFilter.ColName) & PList.Count, Temprng.ToValue))
                                    ' A range gives two parameters written as "@Scode0 And
                                    ' @Scode1" after the operator text.
                                    Ret.Append(PList(PList.Count - 2).ParameterName).Append(" And ").Append(PList(PList.Count - 1).ParameterName)
                                    Temprng = Nothing
                                End If
                            Case EnumDataType.No_DATA
                                ' nothing to do
                            Case Else
                                ' Any other data type is passed as a parameter with its value as
                                ' it is.
                                PList.Add(New SqlParameter("@" & GetColumnName(ItemFilter.ColName) & PList.Count, ItemFilter.KeyValue))
                                .Append("@").Append(GetColumnName(ItemFilter.ColName)).Append(PList.Count - 1)
                        End Select
                        ' Closes the parenthesis that was opened before the column for Contains.
                        If ItemFilter.Operation = EnumOperation.Contains Then .Append(")")
                        Select Case ItemFilter.Position
                            Case EnumConditionPosition.CloseBracket
                                .Append(")")
                        End Select
                    End If
                Next
            End With
        End If

        Return Ret.ToString

    End Function

    ''' <summary>
    ''' Words are split on spaces, empty ones dropped. A word with an odd number of quotes opens or
    ''' closes a phrase. Inside a quoted phrase, adjacent words are joined by near;
    ''' elsewhere they are joined by the ContainsType connector, and any other type joins them with
    ''' nothing. With And_, red "big car" blue becomes red And "big near car" And blue.
    ''' </summary>
    Private Function GetSearchQuery(ByVal Str As String, Optional ContainsType As EnumCondition_And_Or = EnumCondition_And_Or.And_) As String
        ' The words are appended with no separator, so the connector strings carry the spaces.
        Dim ReturnValue As New System.Text.StringBuilder
        Dim Words() As String = Str.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)

        Dim Phrase As Boolean = False
        With ReturnValue
            For i As Int32 = 0 To Words.Length - 1
                If i <> 0 Then

                    If Phrase Then
                        ' A word that is just a quote mark gets no near on either side. For
                        ' example, with And_, red " big car " becomes red And "big near car".
                        If Words(i - 1) <> """" And Words(i) <> """" Then
                            .Append(" near ")
                        End If
                    Else
                        ' The connector is written only between words outside a phrase. A phrase's
                        ' opening word gets it, because Phrase changes only after that word is
                        ' checked.
                        Select Case ContainsType
                            Case EnumCondition_And_Or.And_
                                .Append(" And ")
                            Case EnumCondition_And_Or.OR_
                                .Append(" Or ")
                            Case Else
                                ' do nothing
                        End Select
                    End If
                End If
                ' Counts quotes as the length lost when they are removed. An odd count toggles the
                ' phrase state, so a word like "car" with two quotes toggles nothing.
                If (Words(i).Length - Words(i).Replace("""", "").Length) Mod 2 = 1 Then
                    If Phrase Then
                        Phrase = False
                    Else
                        Phrase = True
                    End If
                End If
                ReturnValue.Append(Words(i))
            Next
        End With
        Return ReturnValue.ToString
    End Function

    ''' <summary>
    ''' Removes each listed word, digit and single letter along with up to one whitespace on each
    ''' side, replacing the match with a space. It then collapses runs of whitespace and trims. For
    ''' example, "the red car" becomes " red car" and then "red car".
    ''' </summary>
    Public Function StripNoiseWords(ByVal s As String) As String
        Dim NoiseWords As String = "\s?\b(?:about|1|after|2|all|also|3|an|4|and|5|another|6|any|7|are|8|as|9|at|0|be|$|because|been|before|being|between|both|but|by|came|can|come|could|did|do|does|each|else|for|from|get|got|has|had|he|have|her|here|him|himself|his|how|if|in|into|is|it|its|just|like|make|many|me|might|more|most|much|must|my|never|no|now|of|on|only|or|other|our|out|over|re|said|same|see|should|since|so|some|still|such|take|than|that|the|their|them|then|there|these|they|this|those|through|to|too|under|up|use|very|want|was|way|we|well|were|what|when|where|which|while|who|will|with|would|you|your|a|b|c|d|e|f|g|h|i|j|k|l|m|n|o|p|q|r|s|t|u|v|w|x|y|z)\b\s?"
        ' IgnoreCase makes "The" and "THE" match too. The \b anchors keep words like "there" from
        ' losing their "the".
        Dim retVal As String = System.Text.RegularExpressions.Regex.Replace(s, NoiseWords, " ", System.Text.RegularExpressions.RegexOptions.IgnoreCase) ' Remove all noise words 
        retVal = System.Text.RegularExpressions.Regex.Replace(retVal, "\s+", " ") ' collapse duplicate whitespaces. 
        Return retVal.Trim
    End Function

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' The first call clears the cached row. Later calls find disposedValue set and change
        ' nothing.
        If Not Me.disposedValue Then
            DataObj = Nothing
        End If
        Me.disposedValue = True
    End Sub
    Private disposedValue As Boolean = False

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#Region "Advanced Code"
    ''' <summary>
    ''' Replaces the value stored for one Scode and key name: it deletes every row with that pair
    ''' and inserts a new one, in a single transaction. The row therefore gets a new Serial each
    ''' time. Any failure is rolled back, logged and returned as False.
    ''' </summary>
    Public Function UpdateUserKeyValue_WithExceptionHandling(ByVal Scode_ As Int32, ByVal KeyName_ As String, ByVal Value_ As String, ByVal RefreshInternalCache_ As Boolean) As Boolean
        Using _Con As New SqlConnection(ConStr)
            Dim _DBtrans As SqlTransaction = Nothing
            Try
                _Con.Open()
                ' The deletes and the insert share this transaction, so a failed insert also
                ' brings back the deleted rows.
                _DBtrans = _Con.BeginTransaction
                '
                Dim DeleteFilter As New List(Of Criteria)
                With DeleteFilter
                    .Add(New Criteria(EnumColumns.Scode, EnumDataType.Int, Scode_, EnumOperation.Equal))
                    .Add(New Criteria(EnumColumns.Keyname, EnumDataType.Txt, KeyName_, EnumOperation.Equal))
                End With
                ' With a transaction passed, DeleteSomeItems and GetDataTable throw instead of
                ' returning a failure, so the Boolean result is not checked.
                DeleteSomeItems(DeleteFilter, _DBtrans)
                '
                Dim _saveresult As SaveResult = SaveData(0, Scode_, KeyName_, Value_, _DBtrans)
                Select Case _saveresult.Result_
                    Case Result.Success
                    Case Else
                        Throw New Exception("Internal DAO Error at SoftUsersAddOns_DAO.SaveData , Returned False :: " & _saveresult.ErrTxt)
                End Select
                _saveresult = Nothing
                ' commit transaction
                _DBtrans.Commit()
                ' Cleared after the commit, so an exception raised later, for example by the cache
                ' refresh, does not try to roll back a committed transaction.
                _DBtrans = Nothing
                _Con.Close()
                ' The refresh runs after the commit. If it throws, the method returns False
                ' although the new value is already saved.
                If RefreshInternalCache_ Then RefreshInternalCache_NoExceptionHandling(Scode_)
                Return True
            Catch ex As Exception
                If Not IsNothing(_DBtrans) Then _DBtrans.Rollback()
                LogError(ex, " :: @SoftUsersAddOns_DAO.UpdateUserSettings")
                Return False
            End Try
        End Using

    End Function

    ''' <summary>
    ''' With LoadFromDB_ set, or with no cache loaded, this queries the Keyvalue for the Scode and
    ''' key name and returns "" when there is no row. Otherwise it reads InternalUserCache, filtered
    ''' by key name alone, so the answer comes from whichever Scode the cache was last loaded for.
    ''' </summary>
    Public Function GetUserKeyValue_NoExceptionHandling(ByVal _Scode As Int32, ByVal _KeyName As String, ByVal LoadFromDB_ As Boolean) As String
        If LoadFromDB_ Or IsNothing(InternalUserCache) Then
            Dim _cols_ As New List(Of EnumColumns)
            Dim _Filters As New List(Of Criteria)

            With _cols_
                .Add(EnumColumns.Keyvalue)
            End With
            With _Filters
                .Add(New Criteria(EnumColumns.Scode, EnumDataType.Int, _Scode, EnumOperation.Equal))
                .Add(New Criteria(EnumColumns.Keyname, EnumDataType.Txt, _KeyName, EnumOperation.Equal))
            End With
            ' No transaction is passed, so a failed query leaves no tables and Tables(0) throws to
            ' the caller.
            Dim DTX As DataTable = GetDataTable(_cols_, _Filters).Tables(0)
            If DTX.Rows.Count = 0 Then
                Return ""
            Else
                ' With duplicate rows for one key, the first row the query returns is the one
                ' used.
                Return DTX.Rows(0)(0)
            End If
        Else
            ' Single quotes are doubled for the DataView filter literal. For example, a key named
            ' it's becomes 'it''s'.
            Using _DtView As New DataView(InternalUserCache, "keyname='" & Replace(_KeyName, "'", "''") & "'", "", DataViewRowState.CurrentRows)
                If _DtView.Count = 0 Then
                    Return ""
                Else
                    Return _DtView.Item(0)("keyvalue")
                End If
            End Using
        End If

    End Function

    ''' <summary>
    ''' Deletes every row for the Scode and key name in the delete method's own transaction, then
    ''' optionally reloads the cache for that Scode. A failed delete returns False before the
    ''' refresh.
    ''' </summary>
    Public Function DeleteUserSpecificKey_WithExceptionHandling(ByVal _Scode As Int32, ByVal _KeyName As String, ByVal _RefreshInternalCache As Boolean) As Boolean
        Try
            Dim DeleteFilter As New List(Of Criteria)
            With DeleteFilter
                .Add(New Criteria(EnumColumns.Scode, EnumDataType.Int, _Scode, EnumOperation.Equal))
                .Add(New Criteria(EnumColumns.Keyname, EnumDataType.Txt, _KeyName, EnumOperation.Equal))
            End With
            ' Passing Nothing makes DeleteSomeItems open and commit its own transaction, and it
            ' returns False rather than throwing.
            If Not DeleteSomeItems(DeleteFilter, Nothing) Then Return False
            If _RefreshInternalCache Then RefreshInternalCache_NoExceptionHandling(_Scode)
            Return True
        Catch ex As Exception
            LogError(ex, " :: @SoftUsersAddOns_DAO.DeleteUserSpecificKey_WithExceptionHandling")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Loads Keyname, Keyvalue and Serial for every row of _Scode into InternalUserCache when there
    ''' is no cache or a reload is forced. Otherwise it returns the cached table as it is, even when
    ''' it was loaded for another Scode.
    ''' </summary>
    Public Function GetUserAddonsKeyValue_DataTable_NoExceptionHandling(ByVal _Scode As Int32, Optional ByVal _ForceReload As Boolean = False) As DataTable

        If IsNothing(InternalUserCache) Or _ForceReload Then
            '
            Dim _cols_ As New List(Of EnumColumns)
            Dim _Filters As New List(Of Criteria)
            With _cols_
                .Add(EnumColumns.Keyname)
                .Add(EnumColumns.Keyvalue)
                .Add(EnumColumns.Serial)
            End With
            With _Filters
                .Add(New Criteria(EnumColumns.Scode, EnumDataType.Int, _Scode, EnumOperation.Equal))
            End With
            ' A failed query gives a DataSet with no tables, so Tables(0) throws here and the
            ' exception reaches the caller, leaving the old cache in place.
            InternalUserCache = GetDataTable(_cols_, _Filters).Tables(0)
            '
        End If
        Return InternalUserCache
    End Function

    ''' <summary>
    ''' Filled by GetUserAddonsKeyValue_DataTable_NoExceptionHandling and read by
    ''' GetUserKeyValue_NoExceptionHandling. It holds the rows of the single Scode it was last
    ''' loaded for.
    ''' </summary>
    Dim InternalUserCache As DataTable

    Public Sub RefreshInternalCache_NoExceptionHandling(ByVal _Scode As Int32)
        ' Forces a reload for _Scode, replacing whatever Scode the cache held before.
        GetUserAddonsKeyValue_DataTable_NoExceptionHandling(_Scode, True)
    End Sub

#End Region

End Class
