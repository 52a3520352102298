' Data access for the ImContainers table: builds SQL text for reads, inserts, updates and deletes,
' runs it through SqlClient, and maps result rows to ImContainerInfo objects. Each write either
' opens and disposes its own connection or, when handed a SqlTransaction, runs on that
' transaction's connection and leaves commit, rollback and closing to the caller. LoadItem and the
' per-column properties share one cached row in DataObj, keyed by Serial, so a get for the cached
' Serial needs no query. Query methods pass Criteria and SortColumn lists through Getfilters and
' GetSortQuery, which turn EnumColumns into names with GetColumnName and gather values into
' numbered SqlParameters.
Imports System.Data.SqlClient
Imports System.Text
Imports System.Text.RegularExpressions

Public Class ImContainers_DAO
    Inherits SoftexDAO
    Implements IDisposable
#Region " Class Members Declarations "
    ''' <summary>
    ''' One ImContainers row. The string fields start as "", so a NULL column read by LoadItem or
    ''' GetListDataObj leaves "" rather than Nothing, while Integer fields stay 0 and Servernow
    ''' stays at the Date default. An object whose Serial is 0 is also what LoadItem returns when no
    ''' row matched.
    ''' </summary>
    Public Class ImContainerInfo

        Public Serial As Integer
        Public Containerno As String = ""
        Public Lc As Integer
        Public Scode As Integer
        Public Servernow As Date
        Public Packinglistno As String = ""
        Public Markings As String = ""
        Public Remarks As String = ""

    End Class

    ''' <summary>
    ''' One WHERE term for Getfilters. ConditionType is the joiner written before the term, Position
    ''' adds an opening or closing bracket around it, and ContainsType is handed to GetSearchQuery
    ''' only for Contains on Txt data.
    ''' </summary>
    Public Class Criteria
        ''' <summary>
        ''' Nothing on an enum field is that enum's zero value, so a Criteria built with the empty
        ''' constructor targets EnumColumns.Serial, the first member, until ColName is set.
        ''' </summary>
        Public ColName As EnumColumns = Nothing
        Public DataType As SoftexDAO.EnumDataType = Nothing
        ''' <summary>
        ''' What KeyValue must hold depends on DataType: a RangeInfo for RangeValues (Getfilters
        ''' casts it with DirectCast), a value CInt accepts for Int, and for Txt anything whose
        ''' ToString gives the text.
        ''' </summary>
        Public KeyValue As Object = New Object()
        Public Operation As SoftexDAO.EnumOperation = Nothing
        Public ConditionType As SoftexDAO.EnumCondition_And_Or = Nothing
        Public Position As SoftexDAO.EnumConditionPosition = Nothing
        Public ContainsType As SoftexDAO.EnumCondition_And_Or

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Defaults give a plain term joined with " and ", no brackets, and words joined with And
        ''' for Contains searches.
        ''' </summary>
        Public Sub New(ByVal Column As EnumColumns, ByVal DataType_ As SoftexDAO.EnumDataType, ByVal Value As Object, ByVal Operation_ As SoftexDAO.EnumOperation, Optional ByVal CondType As SoftexDAO.EnumCondition_And_Or = SoftexDAO.EnumCondition_And_Or.And_, Optional ByVal ConditionPosition As SoftexDAO.EnumConditionPosition = SoftexDAO.EnumConditionPosition.NoBrackets, Optional ByVal ContainsSearchType As SoftexDAO.EnumCondition_And_Or = SoftexDAO.EnumCondition_And_Or.And_)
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
    ''' One ORDER BY entry. GetSortQuery wraps the column name in brackets and adds " desc" when
    ''' IsDesc is True.
    ''' </summary>
    Public Class SortColumn
        Public Column As EnumColumns = Nothing
        Public IsDesc As Boolean = False

        Public Sub New(ByVal Col As EnumColumns, Optional ByVal IsDescending As Boolean = False)
            Column = Col
            IsDesc = IsDescending
        End Sub
    End Class

    ''' <summary>
    ''' Each member except NoColumnName maps through GetColumnName to a column of the same name.
    ''' NoColumnName maps to "", and Getfilters writes no column text for it.
    ''' </summary>
    Public Enum EnumColumns
        Serial
        Containerno
        Lc
        Scode
        Servernow
        Packinglistno
        Markings
        Remarks
        NoColumnName
    End Enum

    ''' <summary>
    ''' Single-row cache shared by LoadItem (which replaces it), the property getters (which read it
    ''' when its Serial matches), the setters (which patch it) and Dispose (which clears it).
    ''' </summary>
    Dim DataObj As ImContainerInfo = Nothing

#End Region

#Region " Constructor and Destructor "

    ''' <summary>
    ''' The connection string and database name go to the base class; every method here opens
    ''' connections from ConStr only for the span of one call.
    ''' </summary>
    Public Sub New(ByVal _ConStr As String, ByVal _DBName As String)
        MyBase.New(_ConStr, _DBName)
    End Sub

#End Region

#Region " CRUD Operation "


#Region " Insert / Update / Delete Functions "
    ''' <summary>
    ''' Reads one row by Serial and copies each non-NULL column onto a new ImContainerInfo. Serial
    ''' is copied only when a row is found, so LoadItem(5) on a missing row returns an object with
    ''' Serial 0 and "" strings. Any exception is logged and gives Nothing.
    ''' </summary>
    Public Function LoadItem(ByVal Serial As Integer, Optional ByVal UpdateInternalObj As Boolean = True) As ImContainerInfo
        Dim DataObject_ As New ImContainerInfo()
        Using Connection As New SqlConnection(ConStr)
            ' The column name is built into the text but the Serial value goes in as a parameter.
            Using cmd As New SqlCommand("select * from [ImContainers] where [" & GetColumnName(EnumColumns.Serial) & "]=@Serial", Connection)
                cmd.Parameters.AddWithValue("@Serial", Serial)
                Try
                    Connection.Open()

                    Dim Reader As SqlDataReader = cmd.ExecuteReader()
                    ' Only the first row is read; a second row with the same Serial would be
                    ' ignored.
                    If Reader.Read() Then
                        DataObject_.Serial = Serial
                        If Not IsDBNull(Reader.Item(GetColumnName(EnumColumns.Containerno))) Then
                            ' Reader.Item returns Object, so this and the assignments below depend
                            ' on implicit conversion to the field's type.
                            DataObject_.Containerno = Reader.Item(GetColumnName(EnumColumns.Containerno))
                        End If
                        If Not IsDBNull(Reader.Item(GetColumnName(EnumColumns.Lc))) Then
                            DataObject_.Lc = Reader.Item(GetColumnName(EnumColumns.Lc))
                        End If
                        If Not IsDBNull(Reader.Item(GetColumnName(EnumColumns.Scode))) Then
                            DataObject_.Scode = Reader.Item(GetColumnName(EnumColumns.Scode))
                        End If
                        If Not IsDBNull(Reader.Item(GetColumnName(EnumColumns.Servernow))) Then
                            DataObject_.Servernow = Reader.Item(GetColumnName(EnumColumns.Servernow))
                        End If
                        If Not IsDBNull(Reader.Item(GetColumnName(EnumColumns.Packinglistno))) Then
                            DataObject_.Packinglistno = Reader.Item(GetColumnName(EnumColumns.Packinglistno))
                        End If
                        If Not IsDBNull(Reader.Item(GetColumnName(EnumColumns.Markings))) Then
                            DataObject_.Markings = Reader.Item(GetColumnName(EnumColumns.Markings))
                        End If
                        If Not IsDBNull(Reader.Item(GetColumnName(EnumColumns.Remarks))) Then
                            DataObject_.Remarks = Reader.Item(GetColumnName(EnumColumns.Remarks))
                        End If
                    End If
                    ' Closing the reader before the connection frees it; if an exception skips
                    ' these lines, the Using blocks still dispose the command and connection.
                    Reader.Close()
                    Reader = Nothing

                    Connection.Close()
                Catch ex As Exception
                    LogError(ex, " :: ImContainers.LoadItem")
                    ' The caller gets Nothing rather than a half-filled object.
                    DataObject_ = Nothing
                End Try
            End Using
        End Using
        ' The cache is replaced whatever the outcome, so a failed load also sets DataObj to
        ' Nothing, and a missing row caches an object with Serial 0.
        If UpdateInternalObj Then
            DataObj = DataObject_
        End If
        Return DataObject_
    End Function
    Public Function SaveData(ByVal Serial As Integer, ByVal Containerno As String, ByVal Lc As Integer, ByVal Scode As Integer, ByVal Packinglistno As String, ByVal Markings As String, ByVal Remarks As String, Optional ByRef DBTrans As SqlTransaction = Nothing) As SaveResult
        Dim Results As New SaveResult

        Dim Connection As SqlConnection = Nothing

        Dim IsExistTrans As Boolean = False
        ' Connection ownership: with no transaction a new connection is created, opened and
        ' disposed here; with one, the transaction's open connection is borrowed and left open.
        If IsNothing(DBTrans) Then
            Connection = New SqlConnection(ConStr)
        Else
            Connection = DBTrans.Connection
            IsExistTrans = True
        End If


        Using cmd As New SqlCommand("AddImContainer", Connection)
            cmd.CommandType = CommandType.StoredProcedure
            With cmd.Parameters
                .AddWithValue("@" & GetColumnName(EnumColumns.Serial), Serial)
                .AddWithValue("@" & GetColumnName(EnumColumns.Containerno), Containerno)
                .AddWithValue("@" & GetColumnName(EnumColumns.Lc), Lc)
                .AddWithValue("@" & GetColumnName(EnumColumns.Scode), Scode)
                .AddWithValue("@" & GetColumnName(EnumColumns.Packinglistno), Packinglistno)
                .AddWithValue("@" & GetColumnName(EnumColumns.Markings), Markings)
                .AddWithValue("@" & GetColumnName(EnumColumns.Remarks), Remarks)
                ' Declared output-only so the procedure can hand back the new key.
                .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output
            End With
            ' A command on a connection with a pending local transaction must carry that
            ' transaction, or SqlClient refuses to run it.
            If IsExistTrans Then
                cmd.Transaction = DBTrans
            End If
            Try
                If IsExistTrans = False Then
                    Connection.Open()
                End If

                cmd.ExecuteNonQuery()
                If Serial = 0 Then
                    ' Value is Object; if the procedure leaves @newcode NULL the conversion to
                    ' Integer throws, and the general Catch turns that into Error_.
                    Serial = cmd.Parameters("@newcode").Value
                End If

                If IsExistTrans = False Then
                    Connection.Close()
                End If
                ' Example: SaveData(0, ...) where the procedure sets @newcode to 17 returns a
                ' Success result carrying 17.
                Results.Finish(Serial, Result.Success, "")
            Catch ex As SqlException
                LogError(ex, " ::ImContainers.SaveData")
                ' SqlException number 2601 is reported as SavedBefore; every other SqlException
                ' becomes Error_.
                If ex.Number = 2601 Then
                    Results.Finish(0, Result.SavedBefore, "")
                Else
                    Results.Finish(0, Result.Error_, "")
                    ' Handle other SQL exceptions here, retry or return an error code.
                End If

            Catch ex As Exception
                LogError(ex, " ::ImContainers.SaveData")
                Results.Finish(0, Result.Error_, "")

            Finally

                ' Only a connection this call created is disposed; a borrowed one stays with its
                ' transaction.
                If IsExistTrans = False Then
                    Connection.Dispose()
                End If

            End Try
        End Using
        Return Results

    End Function
    Public Enum EnumDeleteImContainer
        Error_
        Success
    End Enum
    ''' <summary>
    ''' Deletes the row with this Serial. The affected-row count is ignored, so DeleteItem(999) on a
    ''' missing row still returns Success. Without a transaction a failure is logged and returns
    ''' Error_; inside a transaction it is logged and then thrown, so a caller looping over rows
    ''' stops at the first failure.
    ''' </summary>
    Public Function DeleteItem(ByVal Serial As Integer, Optional ByRef DBTrans As SqlTransaction = Nothing) As EnumDeleteImContainer
        Dim Results As EnumDeleteImContainer

        Dim Connection As SqlConnection = Nothing

        Dim IsExistTrans As Boolean = False
        If IsNothing(DBTrans) Then
            Connection = New SqlConnection(ConStr)
        Else
            Connection = DBTrans.Connection
            IsExistTrans = True
        End If

        Using cmd As New SqlCommand("DELETE FROM ImContainers WHERE Serial=@Serial", Connection)
            cmd.CommandType = CommandType.Text
            With cmd.Parameters
                .AddWithValue("@Serial", Serial)

            End With
            Try
                ' Enlisting replaces opening: the borrowed connection is already open, and the
                ' command must carry its transaction.
                If IsExistTrans Then
                    cmd.Transaction = DBTrans
                Else
                    Connection.Open()
                End If

                cmd.ExecuteNonQuery()

                If Not IsExistTrans Then
                    Connection.Close()
                End If
                Results = EnumDeleteImContainer.Success

            Catch ex As Exception
                LogError(ex, " ::ImContainers.DeleteItem")

                If IsExistTrans Then
                    ' A new empty Exception is thrown, so the caller sees no inner details; the
                    ' original is only in the log. Finally still runs but leaves the borrowed
                    ' connection alone.
                    Throw New Exception()
                End If

                Results = EnumDeleteImContainer.Error_
            Finally

                If IsExistTrans = False Then
                    Connection.Dispose()
                End If

            End Try
        End Using
        Return Results

    End Function
    ''' <summary>
    ''' Deletes every listed Serial as one unit of work. Each DeleteItem call receives a transaction
    ''' (the caller's or one opened here), so any failure arrives here as an exception. An empty
    ''' list opens and commits an empty transaction and returns True.
    ''' </summary>
    Public Function DeleteSomeItems(ByVal Serials As List(Of Integer), Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean
        Dim RVal As Boolean = False


        Dim Connection As SqlConnection = Nothing

        Dim IsExistTrans As Boolean = False
        If IsNothing(DBTrans) Then
            Connection = New SqlConnection(ConStr)
        Else
            Connection = DBTrans.Connection
            IsExistTrans = True
        End If
        ' ID is declared outside the loop and reused by For Each as its loop variable.
        Dim ID As Integer
        Try
            If IsExistTrans = False Then
                Connection.Open()
                ' When no transaction is given, this method opens its own. Because DBTrans is ByRef,
                ' the caller's variable holds this transaction during the call; it is set back to
                ' Nothing once committed or rolled back.
                DBTrans = Connection.BeginTransaction()

            End If
            For Each ID In Serials
                ' Passing DBTrans puts DeleteItem on its transaction path, so a failed delete
                ' throws inside it and control moves to the Catch below.
                If DeleteItem(ID, DBTrans) <> EnumDeleteImContainer.Success Then
                    Throw New Exception()
                End If
            Next

            ' Only a transaction begun here is committed; a caller's transaction is left open for
            ' the caller to finish.
            If IsExistTrans = False Then
                DBTrans.Commit()
                DBTrans = Nothing
                Connection.Close()

            End If
            RVal = True
        Catch ex As Exception
            LogError(ex, " ::ImContainers.DeleteSomeItems")
            RVal = False
            ' A caller's transaction is neither rolled back nor committed here; the exception
            ' tells the caller to do it.
            If IsExistTrans Then
                Throw New Exception()
            End If
            ' DBTrans is still Nothing if Open failed, so there may be nothing to roll back.
            If Not IsNothing(DBTrans) Then
                DBTrans.Rollback()
                DBTrans = Nothing
            End If
            ' Only reached when this call owns the connection, because the borrowed case has
            ' already thrown.
            Connection.Dispose()
        End Try


        Return RVal
    End Function
    ''' <summary>
    ''' Deletes by filter in two steps: GetDataTable with the same Criteria collects matching
    ''' Serials, then the list overload deletes them in one transaction. GetDataTable always adds
    ''' Serial&lt;&gt;0, so rows with Serial 0 are never collected. No match gives an empty list,
    ''' which returns True.
    ''' </summary>
    Public Function DeleteSomeItems(ByVal Filters As List(Of ImContainers_DAO.Criteria), Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean
        Dim RVal As Boolean = False
        ' Only Serial is selected, since it is all the delete step needs.
        Dim SelectColumns As New List(Of ImContainers_DAO.EnumColumns)
        SelectColumns.Add(EnumColumns.Serial)
        Dim SerialsForDeleting As New List(Of Integer)

        'Get Serials to delete them
        Dim Ds As DataSet = GetDataTable(SelectColumns, Filters, Nothing, Nothing, DBTrans:=DBTrans)
        ' A failed read without a transaction gives a DataSet with no tables; nothing is deleted.
        If Ds.Tables.Count = 0 Then Return False
        For Each rw As DataRow In Ds.Tables(0).Rows
            ' Each cell is an Object and is converted to Integer as it is added.
            SerialsForDeleting.Add(rw.Item(GetColumnName(EnumColumns.Serial)))
        Next

        If DeleteSomeItems(SerialsForDeleting, DBTrans) = True Then
            RVal = True
        End If
        Return RVal
    End Function
    ''' <summary>
    ''' Builds and runs one SELECT. In plain mode it is select [top N] cols from ImContainers where
    ''' Serial&lt;&gt;0 filters [group by] [order by]. In paged mode (RowNumber enabled) the query
    ''' goes into a CTE named tbl with a Row_number column, and two statements run: one returns the
    ''' requested range and one returns count(*) as RowsCount over all of tbl, so the DataSet holds
    ''' tables d0 and d1.
    ''' </summary>
    Public Function GetDataTable(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), Optional ByVal RowNumber As SoftexDAO.RangeInfo = Nothing, Optional ByVal ResultsCount As Integer = 0,
      Optional ByVal SortColumns As List(Of SortColumn) = Nothing, Optional ByVal RandomResults As Boolean = False, Optional ByVal GroupBy As List(Of EnumColumns) = Nothing, Optional ByRef DBTrans As SqlTransaction = Nothing) As DataSet
        Dim strBuilder As New System.Text.StringBuilder()
        Dim ParameterList As New List(Of SqlParameter)
        Dim UseRowNumber As Boolean = False
        ' Paging needs both a RangeInfo and its Enable flag; a disabled range falls back to plain
        ' mode.
        If Not IsNothing(RowNumber) Then
            If RowNumber.Enable Then
                UseRowNumber = True
            End If
        End If

        With strBuilder
            ' Select Colums
            If UseRowNumber Then
                ' In paged mode top is not placed inside the CTE; it is applied to the outer
                ' select further down so that numbering covers every matching row.
                .Append("with tbl as (select ")
            Else
                .Append("select ")
                ' A ResultsCount of 0 or less means no top clause.
                If ResultsCount > 0 Then  ' Return part of results
                    .Append(" top ").Append(ResultsCount).Append(" ")
                End If
            End If

            ' Every column is followed by a comma: paged mode needs one before Row_number, and
            ' plain mode removes the last one after the loop.
            For Each col As EnumColumns In Cols
                .Append(GetColumnName(col)).Append(",")
            Next
            If UseRowNumber Then

                .Append("Row_number() over ( order by ")

                Dim AddSortColumns As Boolean = True
                If Not IsNothing(SortColumns) Then
                    If SortColumns.Count > 0 Then
                        ' GetSortQuery's text starts with " order by " whenever SortColumns is
                        ' non-empty, so cutting that prefix leaves just the list for over().
                        ' Example: Containerno desc then Lc gives [Containerno] desc,[Lc], plus
                        ' ,newid() when RandomResults is set.
                        .Append(GetSortQuery(SortColumns, RandomResults).Substring(" order by ".Length))
                    Else
                        AddSortColumns = False
                    End If

                Else
                    AddSortColumns = False
                End If
                ' With no sort columns, numbering falls back to serial. EnumColumns has a Serial
                ' member, so this loop finds it. The first selected column is used only if no enum
                ' name equals "serial" or a group by leaves serial out.
                If AddSortColumns = False Then ' add primary key Column to be in ascending order
                    Dim ColumnNames() As String = [Enum].GetNames(GetType(EnumColumns))
                    For I As Integer = 0 To ColumnNames.Length - 1
                        If ColumnNames(I).ToLower = "serial" AndAlso (IsNothing(GroupBy) OrElse GroupBy.Count = 0 OrElse GroupBy.Contains(EnumColumns.Serial)) Then
                            .Append("serial")
                            AddSortColumns = True

                            Exit For
                        End If
                    Next
                    If AddSortColumns = False Then
                        ' Reached only when a group by leaves Serial out, and then Cols must hold
                        ' at least one column.
                        .Append(GetColumnName(Cols(0)))
                    End If
                End If


                ' The alias RowNumber is what the outer select filters and sorts on.
                .Append(") as 'RowNumber'")
            Else
                ' Plain mode ends the column list here, since no Row_number column follows.
                .Remove(.Length - 1, 1) ' to remove the last comma
            End If


            ' This fixed first condition lets every filter begin with its joiner. A first
            ' criterion joined with OR_ is ORed with it, so without brackets it can also match
            ' rows whose Serial is 0.
            .Append(" From [ImContainers] where ").Append(GetColumnName(EnumColumns.Serial)).Append("<>0 ")


            ' Where conditions
            .Append(Getfilters(Filters, ParameterList))

            ' group by
            If Not IsNothing(GroupBy) AndAlso GroupBy.Count > 0 Then
                ' SQL Server requires every selected column to be grouped or aggregated, so Cols
                ' and GroupBy must agree.
                .Append(" Group by ")
                For Each col As EnumColumns In GroupBy
                    .Append(GetColumnName(col)).Append(",")
                Next
                .Remove(.Length - 1, 1) ' to remove the last comma
            End If

            ' Sort 
            If Not UseRowNumber Then
                ' In plain mode GetSortQuery gives "" when there are no sort columns and
                ' RandomResults is False, leaving the order to the server.
                .Append(GetSortQuery(SortColumns, RandomResults))
            Else
                ' Get Results range 
                .Append(")select ")
                ' Str1 now holds the whole CTE up to and including ")select ", so appending it
                ' again later yields a second statement over the same CTE.
                Dim Str1 As String = .ToString

                If ResultsCount > 0 Then  ' Return part of results
                    ' With paging, top limits rows within the requested range rather than across
                    ' the table.
                    .Append(" top ").Append(ResultsCount)
                End If

                .Append(" * from tbl")
                If RowNumber.Enable Then
                    ' Both ends are inclusive and Row_number starts at 1, so FromValue 11 and
                    ' ToValue 20 return rows 11 to 20, the second page of 10.
                    .Append(" where RowNumber between ").Append(CInt(RowNumber.FromValue)).Append(" and ").Append(CInt(RowNumber.ToValue))
                End If

                .Append(" order by RowNumber")
                ' Example: the text ends as "... order by RowNumber;with tbl as (...)select
                ' count(*) as RowsCount from tbl", and the total count lands in the second table.
                .Append(";").Append(Str1).Append(" count(*) as RowsCount from tbl")


                Str1 = Nothing

            End If

        End With
        Dim Data As New DataSet("D")

        Dim Connection As SqlConnection = Nothing


        ' No Open is needed for a fresh connection, because SqlDataAdapter.Fill opens a closed
        ' connection and closes it afterwards, leaving an open borrowed one open.
        If IsNothing(DBTrans) Then
            Connection = New SqlConnection(ConStr)
        Else
            Connection = DBTrans.Connection
        End If

        Using cmd As New SqlCommand(strBuilder.ToString(), Connection)
            strBuilder = Nothing
            ' The parameters Getfilters collected move onto the command; the list is cleared
            ' because a SqlParameter can belong to only one collection.
            If ParameterList.Count > 0 Then
                For Each Parameter As SqlParameter In ParameterList
                    cmd.Parameters.Add(Parameter)
                Next
                ParameterList.Clear()
            End If
            ParameterList = Nothing

            If Not IsNothing(DBTrans) Then
                cmd.Transaction = DBTrans
            End If
            Using da As New SqlDataAdapter(cmd)
                Try
                    da.Fill(Data)
                    For I As Integer = 0 To Data.Tables.Count - 1
                        ' Tables are renamed by position, so callers read d0 for rows and, in
                        ' paged mode, d1 for the count.
                        Data.Tables(I).TableName = "d" & I
                    Next
                Catch ex As Exception
                    ' Without a transaction the error is logged and the DataSet comes back with no
                    ' tables; with one, a new exception carrying the original's full text is
                    ' thrown so the caller can roll back.
                    LogError(ex, " ::ImContainers.GetDataTable")
                    If Not IsNothing(DBTrans) Then
                        Throw New Exception(ex.ToString)
                    End If
                End Try
            End Using
        End Using

        Return Data
    End Function
    ''' <summary>
    ''' Writes a DataTable's pending changes in one transaction: Added rows are inserted and get
    ''' their new identity written into the Serial column, Modified rows are updated by
    ''' PrimaryColumn, and Deleted rows go through DeleteItem. Unchanged rows are skipped.
    ''' AcceptChanges is not called, so rows keep their RowState after this returns.
    ''' </summary>
    Public Function UpdateDataTable(ByRef Tablex As DataTable, ByVal Columns As List(Of EnumColumns), ByVal PrimaryColumn As EnumColumns, Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean
        Dim strColumns As New StringBuilder("Insert Into ImContainers (") ' Sql statement to Insert
        Dim RVal As Boolean
        Dim strValues As New StringBuilder()

        Dim strUpdateColumns As New StringBuilder("Update ImContainers set ") ' Sql Statement to update

        ' One pass builds all three pieces. Example: Columns {Containerno, Lc} with PrimaryColumn
        ' Serial gives "Insert Into ImContainers ([Containerno],[Lc]) values (@Containerno,@Lc);
        ' set @newcode=@@identity" and "Update ImContainers set Containerno=@Containerno,Lc=@Lc
        ' where Serial=@Serial".
        For Each col As EnumColumns In Columns
            strColumns.Append("[").Append(GetColumnName(col)).Append("]").Append(",")

            If strValues.Length <> 0 Then
                strValues.Append(",")
            End If
            strValues.Append("@").Append(GetColumnName(col))

            strUpdateColumns.Append(GetColumnName(col)).Append("=@").Append(GetColumnName(col)).Append(",")
        Next

        ' Drops the comma after the last column; Columns must hold at least one entry for the
        ' texts to be valid.
        strColumns.Remove(strColumns.Length - 1, 1)
        ' @@identity is read in the same batch as the insert, so @newcode carries the identity
        ' that insert produced.
        strColumns.Append(") values (").Append(strValues.ToString()).Append("); set @newcode=@@identity")
        strValues = Nothing ' clear values

        strUpdateColumns.Remove(strUpdateColumns.Length - 1, 1)
        strUpdateColumns.Append(" where ").Append(GetColumnName(PrimaryColumn)).Append("=@").Append(GetColumnName(PrimaryColumn))

        Dim Connection As SqlConnection = Nothing

        Dim IsExistTrans As Boolean = False
        If IsNothing(DBTrans) Then
            Connection = New SqlConnection(ConStr)
        Else
            Connection = DBTrans.Connection
            IsExistTrans = True
        End If

        ' The text starts empty and is set per row from its RowState.
        Using cmd As New SqlCommand("", Connection) ' as (Insert or Update) will be controls by the rows state
            Try

                If Not IsExistTrans Then
                    Connection.Open()
                    ' Because DBTrans is ByRef, the caller's variable holds this transaction while
                    ' the method runs; it is set back to Nothing after commit or rollback.
                    DBTrans = Connection.BeginTransaction()


                End If
                ' From here on a transaction always exists, whether passed in or begun above.
                cmd.Transaction = DBTrans

                For Each rw As DataRow In Tablex.Rows
                    Select Case rw.RowState
                        Case DataRowState.Added, DataRowState.Modified

                            If rw.RowState = DataRowState.Added Then
                                cmd.CommandText = strColumns.ToString()
                            Else
                                cmd.CommandText = strUpdateColumns.ToString()
                            End If

                            With cmd.Parameters
                                ' Parameters are cleared for each row because an insert needs
                                ' @newcode and an update needs the key parameter.
                                .Clear()
                                For Each Col As EnumColumns In Columns
                                    .AddWithValue("@" & GetColumnName(Col), rw.Item(GetColumnName(Col)))
                                Next

                                If rw.RowState = DataRowState.Added Then
                                    .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output
                                Else
                                    .AddWithValue("@" & GetColumnName(PrimaryColumn), rw.Item(GetColumnName(PrimaryColumn)))
                                End If

                            End With

                            cmd.ExecuteNonQuery()
                            If rw.RowState = DataRowState.Added Then
                                ' The new key is always written to the Serial column, whatever
                                ' PrimaryColumn is, so the table must contain a writable Serial
                                ' column.
                                rw.Item(GetColumnName(EnumColumns.Serial)) = cmd.Parameters("@newcode").Value
                            End If

                        Case DataRowState.Deleted
                            ' A deleted row's values can only be read through
                            ' DataRowVersion.Original. With DBTrans set, a failed delete throws,
                            ' which leads to the rollback below; the returned status is not
                            ' checked.
                            DeleteItem(rw.Item(GetColumnName(EnumColumns.Serial), DataRowVersion.Original), DBTrans)
                    End Select
                Next

                If Not IsExistTrans Then
                    DBTrans.Commit()
                    DBTrans = Nothing
                    Connection.Close()
                End If

                RVal = True
            Catch ex As Exception
                LogError(ex, " ::ImContainers.UpdateDataTable")
                RVal = False
                ' Same ending as DeleteSomeItems: a caller's transaction is left to the caller by
                ' throwing, and one begun here is rolled back and its connection disposed.
                If IsExistTrans Then
                    Throw New Exception()
                End If
                If Not IsNothing(DBTrans) Then
                    DBTrans.Rollback()
                    DBTrans = Nothing
                End If
                Connection.Dispose()
            End Try
        End Using
        Return RVal
    End Function
#End Region

#Region " Select Functions"




    ''' <summary>
    ''' Runs GetDataTable without a transaction or random order and turns each row of the first
    ''' table into an ImContainerInfo. Only the fields in Cols are filled; the rest keep their
    ''' defaults. In paged mode the count table is ignored. Any error, including a failed read that
    ''' leaves no Tables(0), returns Nothing rather than a partial list.
    ''' </summary>
    Public Function GetListDataObj(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), Optional ByVal RowNumber As SoftexDAO.RangeInfo = Nothing, Optional ByVal ResultsCount As Integer = 0,
     Optional ByVal SortColumns As List(Of SortColumn) = Nothing, Optional ByVal GroupBy As List(Of EnumColumns) = Nothing) As List(Of ImContainerInfo)
        Dim DataList As New List(Of ImContainerInfo)
        Try
            For Each rw As DataRow In GetDataTable(Cols, Filters, RowNumber, ResultsCount, SortColumns, False, GroupBy).Tables(0).Rows
                Dim DataObject_ As New ImContainerInfo()
                ' NoColumnName has no Case here, so it adds nothing to the object.
                For Each col As EnumColumns In Cols
                    Select Case col
                        Case EnumColumns.Serial
                            If Not IsDBNull(rw.Item(GetColumnName(col))) Then
                                DataObject_.Serial = rw.Item(GetColumnName(col))
                            End If
                        Case EnumColumns.Containerno
                            If Not IsDBNull(rw.Item(GetColumnName(col))) Then
                                DataObject_.Containerno = rw.Item(GetColumnName(col))
                            End If
                        Case EnumColumns.Lc
                            If Not IsDBNull(rw.Item(GetColumnName(col))) Then
                                DataObject_.Lc = rw.Item(GetColumnName(col))
                            End If
                        Case EnumColumns.Scode
                            If Not IsDBNull(rw.Item(GetColumnName(col))) Then
                                DataObject_.Scode = rw.Item(GetColumnName(col))
                            End If
                        Case EnumColumns.Servernow
                            If Not IsDBNull(rw.Item(GetColumnName(col))) Then
                                DataObject_.Servernow = rw.Item(GetColumnName(col))
                            End If
                        Case EnumColumns.Packinglistno
                            If Not IsDBNull(rw.Item(GetColumnName(col))) Then
                                DataObject_.Packinglistno = rw.Item(GetColumnName(col))
                            End If
                        Case EnumColumns.Markings
                            If Not IsDBNull(rw.Item(GetColumnName(col))) Then
                                DataObject_.Markings = rw.Item(GetColumnName(col))
                            End If
                        Case EnumColumns.Remarks
                            If Not IsDBNull(rw.Item(GetColumnName(col))) Then
                                DataObject_.Remarks = rw.Item(GetColumnName(col))
                            End If
                    End Select
                Next
                DataList.Add(DataObject_)
            Next
        Catch ex As Exception
            LogError(ex, " :: ImContainers.GetListDataObj")
            DataList = Nothing
        End Try
        Return DataList
    End Function
    ''' <summary>
    ''' Builds an ImContainerInfo from its arguments without touching the database or the DataObj
    ''' cache.
    ''' </summary>
    Public Function GetObject(ByVal Serial As Integer, ByVal Containerno As String, ByVal Lc As Integer, ByVal Scode As Integer, ByVal Servernow As Date, ByVal Packinglistno As String, ByVal Markings As String, ByVal Remarks As String) As ImContainerInfo
        Dim DataObject_ As New ImContainerInfo()
        With DataObject_
            .Serial = Serial
            .Containerno = Containerno
            .Lc = Lc
            .Scode = Scode
            .Servernow = Servernow
            .Packinglistno = Packinglistno
            .Markings = Markings
            .Remarks = Remarks
        End With
        Return DataObject_
    End Function

#End Region

#Region " Single Value Property Functions"

    ''' <summary>
    ''' Being the Default property, dao(serial) reads or writes Containerno. The setter writes one
    ''' column with an UPDATE keyed by Serial when UpdateDB is True, then patches the cache.
    ''' UpdateDB False with UpdateInternalObj True changes only a matching cached object. Errors are
    ''' thrown in both modes.
    ''' </summary>
    Default Public Property Containerno(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As String
        Get
            ' When the cached object holds this Serial, its value is returned. Otherwise the row is
            ' loaded, and then cached.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Containerno
            End If
            Return CheckLoaded(LoadItem(Serial), Serial).Containerno
        End Get
        Set(ByVal Value As String)
            If UpdateDB Then
                Dim Columnname As String = GetColumnName(EnumColumns.Containerno)
                Dim strBuilder As New System.Text.StringBuilder("Update ImContainers set ")
                ' Serial is an Integer, so its text placed in the WHERE clause is only digits and
                ' a possible minus sign; the new value goes in as a parameter.
                strBuilder.Append("[").Append(Columnname).Append("]=@").Append(Columnname).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim Connection As SqlConnection = Nothing

                Dim IsExistTrans As Boolean = False
                ' Same ownership rule as the write methods: a new connection is created here, or
                ' the transaction's open one is borrowed.
                If IsNothing(DBTrans) Then
                    Connection = New SqlConnection(ConStr)
                Else
                    Connection = DBTrans.Connection
                    IsExistTrans = True
                End If

                Using cmd As New SqlCommand(strBuilder.ToString(), Connection)
                    strBuilder = Nothing
                    cmd.Parameters.AddWithValue("@" & Columnname, Value)

                    Try
                        If IsExistTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            Connection.Open()
                        End If

                        cmd.ExecuteNonQuery()
                        If Not IsExistTrans Then
                            Connection.Close()
                        End If
                    Catch ex As Exception
                        ' Inside a transaction the error is wrapped and thrown before LogError is
                        ' reached; without one it is logged and rethrown with its original stack
                        ' trace.
                        If IsExistTrans Then
                            Throw New Exception(ex.Message, ex)
                        End If
                        LogError(ex, " ::ImContainers.Containerno")
                        Throw
                    Finally
                        ' Only a connection created in this setter is disposed.
                        If IsExistTrans = False Then
                            Connection.Dispose()

                        End If

                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                ' Only a cached object with this Serial is changed. Otherwise the cache is
                ' left as it is, and the next get loads the row.
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Containerno = Value
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same get and set pattern as Containerno, applied to the Lc column.
    ''' </summary>
    Public Property Lc(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Lc
            End If
            ' LoadItem also replaces the cache, so reading another Serial here evicts the cached
            ' row.
            Return CheckLoaded(LoadItem(Serial), Serial).Lc
        End Get
        Set(ByVal Value As Integer)
            If UpdateDB Then
                Dim Columnname As String = GetColumnName(EnumColumns.Lc)
                Dim strBuilder As New System.Text.StringBuilder("Update ImContainers set ")
                strBuilder.Append("[").Append(Columnname).Append("]=@").Append(Columnname).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim Connection As SqlConnection = Nothing

                Dim IsExistTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Connection = New SqlConnection(ConStr)
                Else
                    Connection = DBTrans.Connection
                    IsExistTrans = True
                End If

                Using cmd As New SqlCommand(strBuilder.ToString(), Connection)
                    strBuilder = Nothing
                    cmd.Parameters.AddWithValue("@" & Columnname, Value)

                    Try
                        If IsExistTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            Connection.Open()
                        End If

                        cmd.ExecuteNonQuery()
                        If Not IsExistTrans Then
                            Connection.Close()
                        End If
                    Catch ex As Exception
                        If IsExistTrans Then
                            Throw New Exception(ex.Message, ex)
                        End If
                        LogError(ex, " ::ImContainers.Lc")
                        Throw
                    Finally
                        If IsExistTrans = False Then
                            Connection.Dispose()

                        End If

                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Lc = Value
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same get and set pattern as Containerno, for the Scode column; the setter changes only this
    ''' column and leaves the rest of the row as stored.
    ''' </summary>
    Public Property Scode(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Scode
            End If
            Return CheckLoaded(LoadItem(Serial), Serial).Scode
        End Get
        Set(ByVal Value As Integer)
            If UpdateDB Then
                Dim Columnname As String = GetColumnName(EnumColumns.Scode)
                Dim strBuilder As New System.Text.StringBuilder("Update ImContainers set ")
                strBuilder.Append("[").Append(Columnname).Append("]=@").Append(Columnname).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim Connection As SqlConnection = Nothing

                Dim IsExistTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Connection = New SqlConnection(ConStr)
                Else
                    Connection = DBTrans.Connection
                    IsExistTrans = True
                End If

                Using cmd As New SqlCommand(strBuilder.ToString(), Connection)
                    strBuilder = Nothing
                    cmd.Parameters.AddWithValue("@" & Columnname, Value)

                    Try
                        If IsExistTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            Connection.Open()
                        End If

                        cmd.ExecuteNonQuery()
                        If Not IsExistTrans Then
                            Connection.Close()
                        End If
                    Catch ex As Exception
                        If IsExistTrans Then
                            Throw New Exception(ex.Message, ex)
                        End If
                        LogError(ex, " ::ImContainers.Scode")
                        Throw
                    Finally
                        If IsExistTrans = False Then
                            Connection.Dispose()

                        End If

                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Scode = Value
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' SaveData does not send Servernow, so this setter and UpdateDataTable (when Servernow is in
    ''' its Columns) are the writes here that can change it.
    ''' </summary>
    Public Property Servernow(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Date
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Servernow
            End If
            Return CheckLoaded(LoadItem(Serial), Serial).Servernow
        End Get
        Set(ByVal Value As Date)
            If UpdateDB Then
                Dim Columnname As String = GetColumnName(EnumColumns.Servernow)
                Dim strBuilder As New System.Text.StringBuilder("Update ImContainers set ")
                ' The Date value goes in as a parameter, so its text form plays no part in the
                ' SQL.
                strBuilder.Append("[").Append(Columnname).Append("]=@").Append(Columnname).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim Connection As SqlConnection = Nothing

                Dim IsExistTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Connection = New SqlConnection(ConStr)
                Else
                    Connection = DBTrans.Connection
                    IsExistTrans = True
                End If

                Using cmd As New SqlCommand(strBuilder.ToString(), Connection)
                    strBuilder = Nothing
                    cmd.Parameters.AddWithValue("@" & Columnname, Value)

                    Try
                        If IsExistTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            Connection.Open()
                        End If

                        cmd.ExecuteNonQuery()
                        If Not IsExistTrans Then
                            Connection.Close()
                        End If
                    Catch ex As Exception
                        If IsExistTrans Then
                            Throw New Exception(ex.Message, ex)
                        End If
                        LogError(ex, " ::ImContainers.Servernow")
                        Throw
                    Finally
                        If IsExistTrans = False Then
                            Connection.Dispose()

                        End If

                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Servernow = Value
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same get and set pattern as Containerno, for the Packinglistno column.
    ''' </summary>
    Public Property Packinglistno(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As String
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Packinglistno
            End If
            Return CheckLoaded(LoadItem(Serial), Serial).Packinglistno
        End Get
        Set(ByVal Value As String)
            If UpdateDB Then
                Dim Columnname As String = GetColumnName(EnumColumns.Packinglistno)
                Dim strBuilder As New System.Text.StringBuilder("Update ImContainers set ")
                strBuilder.Append("[").Append(Columnname).Append("]=@").Append(Columnname).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim Connection As SqlConnection = Nothing

                Dim IsExistTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Connection = New SqlConnection(ConStr)
                Else
                    Connection = DBTrans.Connection
                    IsExistTrans = True
                End If

                Using cmd As New SqlCommand(strBuilder.ToString(), Connection)
                    strBuilder = Nothing
                    cmd.Parameters.AddWithValue("@" & Columnname, Value)

                    Try
                        If IsExistTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            Connection.Open()
                        End If

                        cmd.ExecuteNonQuery()
                        If Not IsExistTrans Then
                            Connection.Close()
                        End If
                    Catch ex As Exception
                        If IsExistTrans Then
                            Throw New Exception(ex.Message, ex)
                        End If
                        LogError(ex, " ::ImContainers.Packinglistno")
                        Throw
                    Finally
                        If IsExistTrans = False Then
                            Connection.Dispose()

                        End If

                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Packinglistno = Value
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same get and set pattern as Containerno, for the Markings column.
    ''' </summary>
    Public Property Markings(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As String
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Markings
            End If
            Return CheckLoaded(LoadItem(Serial), Serial).Markings
        End Get
        Set(ByVal Value As String)
            If UpdateDB Then
                Dim Columnname As String = GetColumnName(EnumColumns.Markings)
                Dim strBuilder As New System.Text.StringBuilder("Update ImContainers set ")
                strBuilder.Append("[").Append(Columnname).Append("]=@").Append(Columnname).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim Connection As SqlConnection = Nothing

                Dim IsExistTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Connection = New SqlConnection(ConStr)
                Else
                    Connection = DBTrans.Connection
                    IsExistTrans = True
                End If

                Using cmd As New SqlCommand(strBuilder.ToString(), Connection)
                    strBuilder = Nothing
                    cmd.Parameters.AddWithValue("@" & Columnname, Value)

                    Try
                        If IsExistTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            Connection.Open()
                        End If

                        cmd.ExecuteNonQuery()
                        If Not IsExistTrans Then
                            Connection.Close()
                        End If
                    Catch ex As Exception
                        If IsExistTrans Then
                            Throw New Exception(ex.Message, ex)
                        End If
                        LogError(ex, " ::ImContainers.Markings")
                        Throw
                    Finally
                        If IsExistTrans = False Then
                            Connection.Dispose()

                        End If

                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Markings = Value
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same get and set pattern as Containerno, for the Remarks column.
    ''' </summary>
    Public Property Remarks(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As String
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Remarks
            End If
            Return CheckLoaded(LoadItem(Serial), Serial).Remarks
        End Get
        Set(ByVal Value As String)
            If UpdateDB Then
                Dim Columnname As String = GetColumnName(EnumColumns.Remarks)
                Dim strBuilder As New System.Text.StringBuilder("Update ImContainers set ")
                strBuilder.Append("[").Append(Columnname).Append("]=@").Append(Columnname).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim Connection As SqlConnection = Nothing

                Dim IsExistTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Connection = New SqlConnection(ConStr)
                Else
                    Connection = DBTrans.Connection
                    IsExistTrans = True
                End If

                Using cmd As New SqlCommand(strBuilder.ToString(), Connection)
                    strBuilder = Nothing
                    cmd.Parameters.AddWithValue("@" & Columnname, Value)

                    Try
                        If IsExistTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            Connection.Open()
                        End If

                        cmd.ExecuteNonQuery()
                        If Not IsExistTrans Then
                            Connection.Close()
                        End If
                    Catch ex As Exception
                        If IsExistTrans Then
                            Throw New Exception(ex.Message, ex)
                        End If
                        LogError(ex, " ::ImContainers.Remarks")
                        Throw
                    Finally
                        If IsExistTrans = False Then
                            Connection.Dispose()

                        End If

                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Remarks = Value
                End If
            End If
        End Set
    End Property
#End Region

#End Region

#Region " Helper Functions "

    ''' <summary>
    ''' Every SQL text in the class gets its column names from here, so a column renamed in the
    ''' database changes only in this Select Case. NoColumnName gives "".
    ''' </summary>
    Public Function GetColumnName(ByVal Col As EnumColumns) As String
        Select Case Col
            Case EnumColumns.Serial
                Return "Serial"
            Case EnumColumns.Containerno
                Return "Containerno"
            Case EnumColumns.Lc
                Return "Lc"
            Case EnumColumns.Scode
                Return "Scode"
            Case EnumColumns.Servernow
                Return "Servernow"
            Case EnumColumns.Packinglistno
                Return "Packinglistno"
            Case EnumColumns.Markings
                Return "Markings"
            Case EnumColumns.Remarks
                Return "Remarks"
            Case EnumColumns.NoColumnName
                Return ""
        End Select
        ' Reached only for values outside the enum, such as CType(42, EnumColumns), which gives
        ' "42".
        Return Col.ToString()
    End Function
    ''' <summary>
    ''' Example: Containerno descending then Lc with RandomResults gives " order by [Containerno]
    ''' desc,[Lc],newid()". RandomResults alone gives " order by newid() ", and no columns with no
    ''' random gives "". GetDataTable relies on the " order by " prefix whenever columns are given.
    ''' </summary>
    Private Function GetSortQuery(ByVal SortCols As List(Of SortColumn), Optional ByVal RandomResults As Boolean = False) As String
        Dim strBuilder As New System.Text.StringBuilder
        With strBuilder
            If Not IsNothing(SortCols) AndAlso SortCols.Count > 0 Then
                .Append(" order by ")
                For Each SortCol As SortColumn In SortCols

                    .Append("[").Append(GetColumnName(SortCol.Column)).Append("]").Append(IIf(SortCol.IsDesc, " desc", "")).Append(",")
                Next
                .Remove(.Length - 1, 1)
            End If
            If RandomResults Then
                If strBuilder.Length > 0 Then
                    .Append(",").Append("newid()")
                Else
                    .Append(" order by newid() ")
                End If
            End If
        End With
        Return strBuilder.ToString()
    End Function
    Private Function Getfilters(ByVal Filters As List(Of Criteria), ByRef PList As List(Of SqlParameter)) As String
        Dim strBuilder As New System.Text.StringBuilder
        If Not IsNothing(Filters) Then

            With strBuilder
                Dim UseFilter As Boolean = True

                For Each Col As Criteria In Filters
                    UseFilter = True
                    ' A range with Enable False drops the whole term, including its joiner and any
                    ' bracket it carries, so brackets set on such a term disappear with it.
                    If Col.DataType = EnumDataType.RangeValues AndAlso Not IsNothing(Col.KeyValue) Then
                        UseFilter = DirectCast(Col.KeyValue, RangeInfo).Enable
                    End If
                    If UseFilter Then


                        Select Case Col.ConditionType
                            Case EnumCondition_And_Or.And_
                                .Append(" and ")
                            Case EnumCondition_And_Or.OR_
                                .Append(" or ")
                            Case EnumCondition_And_Or.Empty_
                        End Select

                        Select Case Col.Position
                            Case EnumConditionPosition.OpenBracket
                                .Append("(")
                        End Select
                        Select Case Col.Operation
                            Case EnumOperation.Contains
                                .Append(GetOperation(Col.Operation)).Append("(")
                        End Select

                        Select Case Col.ColName
                            ' NoColumnName writes no column, leaving only the operator and value
                            ' text.
                            Case EnumColumns.NoColumnName
                            Case Else
                                .Append(GetColumnName(Col.ColName))
                        End Select


                        Select Case Col.Operation
                            Case EnumOperation.Contains
                                .Append(", ")
                            ' NO_Operation writes no operator between column and value.
                            Case EnumOperation.NO_Operation
                            Case Else

                                .Append(GetOperation(Col.Operation))
                        End Select
                        Select Case Col.DataType
                            Case EnumDataType.Txt
                                Select Case Col.Operation
                                    Case EnumOperation.Contains
                                        ' Txt parameters come from AddFilterParameter, numbered by
                                        ' their place in PList, such as @FilterValue0, so two
                                        ' Txt criteria on the same column get distinct names.
                                        .Append(AddFilterParameter(GetSearchQuery(Col.KeyValue.ToString, Col.ContainsType), PList)) ' Contains condition
                                    Case Else
                                        .Append(AddFilterParameter(Col.KeyValue.ToString, PList))
                                End Select
                            Case EnumDataType.ListOfInteger
                                ' The text from GetSerialsStrFromList goes straight into the SQL
                                ' rather than through a parameter.
                                .Append(GetSerialsStrFromList(Col.KeyValue))
                            Case EnumDataType.Int
                                ' CInt gives an Integer, so only digits and a possible sign reach
                                ' the text.
                                .Append(CInt(Col.KeyValue))
                            Case EnumDataType.RangeValues
                                If UseFilter Then
                                    Dim RangeObj As RangeInfo = Col.KeyValue
                                    ' Two parameters are written with " And " between them.
                                    ' Example: with one parameter already in PList, this gives
                                    ' "@FilterValue1 And @FilterValue2".
                                    strBuilder.Append(AddFilterParameter(RangeObj.FromValue, PList)).Append(" And ").Append(AddFilterParameter(RangeObj.ToValue, PList))
                                    RangeObj = Nothing
                                End If
                            Case EnumDataType.No_DATA
                            Case Else
                                ' Other data types pass KeyValue through as a parameter without
                                ' conversion; Nothing becomes DBNull in AddFilterParameter.
                                .Append(AddFilterParameter(Col.KeyValue, PList))
                        End Select
                        Select Case Col.Operation
                            Case EnumOperation.Contains
                                .Append(")")
                        End Select
                        Select Case Col.Position
                            Case EnumConditionPosition.CloseBracket
                                .Append(")")
                        End Select
                    End If
                Next
            End With

        End If
        Return strBuilder.ToString()
    End Function
    Private Function AddFilterParameter(ByVal Value As Object, ByVal PList As List(Of SqlParameter)) As String
        Dim Name As String = "@FilterValue" & PList.Count
        PList.Add(New SqlParameter(Name, If(Value, DBNull.Value)))
        Return Name
    End Function
    ''' <summary>
    ''' The text is split on spaces, dropping empty words, and words are joined by " And " or " Or "
    ''' according to ContainsType. Inside a quoted phrase they are joined by " near " instead. For
    ''' example, "red box" lid with And_ becomes "red near box" And lid. Any other ContainsType
    ''' joins words with no separator.
    ''' </summary>
    Private Function GetSearchQuery(ByVal Str As String, Optional ByVal ContainsType As EnumCondition_And_Or = EnumCondition_And_Or.And_) As String
        Dim strBuilder As New System.Text.StringBuilder
        Dim Words() As String = Str.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        Dim I As Integer = 0
        Dim Near As Boolean = False
        With strBuilder
            Do While I < Words.Length
                If I <> 0 Then
                    If Near Then
                        ' A word that is only a quote mark gets no near next to it, so an opening
                        ' or closing quote written alone adds no extra near.
                        If Words(I - 1) <> """" And Words(I) <> """" Then
                            .Append(" near ")
                        End If
                    Else
                        Select Case ContainsType
                            Case EnumCondition_And_Or.And_
                                .Append(" And ")
                            Case EnumCondition_And_Or.OR_
                                .Append(" Or ")

                        End Select
                    End If

                End If
                ' A word with an odd number of quote marks opens or closes a phrase. The toggle
                ' follows the separator, so the word opening a phrase is joined with And/Or and
                ' the word closing it with near. Trace for "red box" lid: "red gets no separator
                ' and opens, box" gets " near " and closes, lid gets " And ". A word with two
                ' quotes changes nothing.
                If (Words(I).Length - Words(I).Replace("""", "").Length) Mod 2 = 1 Then
                    If Near Then
                        Near = False
                    Else
                        Near = True
                    End If

                End If
                strBuilder.Append(Words(I))

                I += 1
            Loop
        End With

        Return strBuilder.ToString()

    End Function
    ''' <summary>
    ''' Removes each listed word, case-insensitive, as a whole word with at most one space on each
    ''' side, replacing it with one space, then collapses runs of whitespace and trims. Example:
    ''' "The Red box a" becomes " Red box " and then "Red box". Single letters and digits are in the
    ''' list, so they are removed too.
    ''' </summary>
    Public Function StripNoiseWords(ByVal s As String) As String

        Dim noisewords As String = "\s?\b(?:about|1|after|2|all|also|3|an|4|and|5|another|6|any|7|are|8|as|9|at|0|be|$|because|been|before|being|between|both|but|by|came|can|come|could|did|do|does|each|else|for|from|get|got|has|had|he|have|her|here|him|himself|his|how|if|in|into|is|it|its|just|like|make|many|me|might|more|most|much|must|my|never|no|now|of|on|only|or|other|our|out|over|re|said|same|see|should|since|so|some|still|such|take|than|that|the|their|them|then|there|these|they|this|those|through|to|too|under|up|use|very|want|was|way|we|well|were|what|when|where|which|while|who|will|with|would|you|your|a|b|c|d|e|f|g|h|i|j|k|l|m|n|o|p|q|r|s|t|u|v|w|x|y|z)\b\s?"

        Dim result As String = Regex.Replace(s, noisewords, " ", RegexOptions.IgnoreCase)
        result = Regex.Replace(result, "\s+", " ")
        Return result.Trim()
    End Function
#End Region

#Region "IDisposable"
    ''' <summary>
    ''' Only the cached row needs clearing, because every connection in this class is opened and
    ''' released within a single call. The disposing flag is not consulted.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            DataObj = Nothing
        End If
        Me.disposedValue = True
    End Sub
    ''' <summary>
    ''' Set after the first Dispose, so later calls do nothing.
    ''' </summary>
    Private disposedValue As Boolean = False        ' To detect redundant calls
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        ' Dispose has already cleared the cache, so the object needs no finalization.
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
