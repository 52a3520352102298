Imports System.Data.SqlClient
Imports System.Text

Public Class IMLCs_DAO
    Inherits SoftexDAO
    Implements IDisposable

    ''' <summary>
    ''' A single cached record shared by LoadItem and every property. Dispose clears it.
    ''' </summary>
    Private DataObj As IMLCInfo = Nothing

    ''' <summary>
    ''' ConStr, which every method here uses, comes from the base class.
    ''' </summary>
    Sub New(ByVal _ConStr As String, ByVal _DBName As String)
        ' Both arguments go to SoftexDAO unchanged; this class keeps no copy and reads the
        ' connection string back through the inherited ConStr.
        MyBase.New(_ConStr, _DBName)
    End Sub

    ''' <summary>
    ''' Member names match the IMLCs columns one for one. NoColumnName stands for no column at all.
    ''' </summary>
    Enum EnumColumns
        ''' <summary>
        ''' Members take the default values 0, 1, 2 and so on, but no code here depends on those
        ''' numbers, because GetColumnName maps each member to its name explicitly and the paging
        ''' fallback in GetDataTable searches by name.
        ''' </summary>
        Serial
        Name
        Supplierinvoiceno
        Supplierproformano
        Remarks
        Bank
        Estfreightdate
        Actualfreightdate
        Blno
        Ffname
        Sealinename
        Loadingport
        Arrivalport
        Coinrate
        Customsbroker
        Country
        Customsdocno
        Estdeliverydate
        Actualdeliverydate
        Imcontract
        Scode
        Servernow
        Status
        ''' <summary>
        ''' Getfilters checks for this member and writes no column, so a criterion with it carries
        ''' only its connector, brackets, operation and value.
        ''' </summary>
        NoColumnName
    End Enum
    ''' <summary>
    ''' The returned names serve as SQL column names, stored procedure parameter names and DataRow
    ''' keys, so they must match the table and the procedures. NoColumnName gives an empty string
    ''' for criteria that carry no column. A value outside the enum falls back to its ToString,
    ''' which is the number.
    ''' </summary>
    Public Function GetColumnName(ByVal Col As EnumColumns) As String
        ' Names come back without brackets. GetSortQuery, UpdateDataTable's insert list and the
        ' single-column setters add brackets themselves, while the select list, GROUP BY, WHERE
        ' and parameter names use the bare name.
        Select Case Col
            Case EnumColumns.Serial
                Return "Serial"
            Case EnumColumns.Name
                Return "Name"
            Case EnumColumns.Supplierinvoiceno
                Return "Supplierinvoiceno"
            Case EnumColumns.Supplierproformano
                Return "Supplierproformano"
            Case EnumColumns.Remarks
                Return "Remarks"
            Case EnumColumns.Bank
                Return "Bank"
            Case EnumColumns.Estfreightdate
                Return "Estfreightdate"
            Case EnumColumns.Actualfreightdate
                Return "Actualfreightdate"
            Case EnumColumns.Blno
                Return "Blno"
            Case EnumColumns.Ffname
                Return "Ffname"
            Case EnumColumns.Sealinename
                Return "Sealinename"
            Case EnumColumns.Loadingport
                Return "Loadingport"
            Case EnumColumns.Arrivalport
                Return "Arrivalport"
            Case EnumColumns.Coinrate
                Return "Coinrate"
            Case EnumColumns.Customsbroker
                Return "Customsbroker"
            Case EnumColumns.Country
                Return "Country"
            Case EnumColumns.Customsdocno
                Return "Customsdocno"
            Case EnumColumns.Estdeliverydate
                Return "Estdeliverydate"
            Case EnumColumns.Actualdeliverydate
                Return "Actualdeliverydate"
            Case EnumColumns.Imcontract
                Return "Imcontract"
            Case EnumColumns.Scode
                Return "Scode"
            Case EnumColumns.Servernow
                Return "Servernow"
            Case EnumColumns.Status
                Return "Status"
            Case EnumColumns.NoColumnName
                ' In Getfilters a Txt criterion with NoColumnName therefore gets a parameter named
                ' only by its number, such as @0 for the first parameter in the query.
                Return ""
            Case Else
                Return Col.ToString
        End Select
    End Function


    ''' <summary>
    ''' One ORDER BY entry; IsDesc adds desc.
    ''' </summary>
    Public Class SortColumn
        ''' <summary>
        ''' GetSortQuery writes this column in brackets, as [Name].
        ''' </summary>
        Public Column As EnumColumns
        ''' <summary>
        ''' False writes nothing after the column, so SQL's default ascending order applies.
        ''' </summary>
        Public IsDesc As Boolean = False

        ''' <summary>
        ''' Example: New SortColumn(EnumColumns.Bank, True) becomes [Bank] desc in the ORDER BY.
        ''' </summary>
        Public Sub New(ByVal Col As EnumColumns, Optional ByVal IsDescending As Boolean = False)
            Column = Col
            IsDesc = IsDescending
        End Sub
    End Class
    ''' <summary>
    ''' One WHERE fragment for Getfilters. KeyValue must fit DataType: convertible to text for Txt,
    ''' an Integer for Int, a RangeInfo for RangeValues, and whatever GetSerialsStrFromList accepts
    ''' for ListOfInteger.
    ''' </summary>
    Public Class Criteria
        ''' <summary>
        ''' With NoColumnName the fragment has no column, so the operation text and value follow the
        ''' connector or bracket directly.
        ''' </summary>
        Public ColName As EnumColumns
        ''' <summary>
        ''' Chooses how KeyValue reaches SQL. Txt, RangeValues and any type without its own case
        ''' become parameters, Int and ListOfInteger are written into the text, and No_DATA adds no
        ''' value at all.
        ''' </summary>
        Public DataType As EnumDataType
        ''' <summary>
        ''' The default is a bare Object, not Nothing, so a RangeValues criterion left at this
        ''' default reaches the RangeInfo cast in Getfilters and throws; a real value must be
        ''' assigned for every type except No_DATA.
        ''' </summary>
        Public KeyValue As Object = New Object
        ''' <summary>
        ''' GetOperation turns this into operator text. NO_Operation writes nothing between column
        ''' and value, and Contains places column and value inside the operator's parentheses.
        ''' </summary>
        Public Operation As EnumOperation
        ''' <summary>
        ''' Written before the fragment as " and " or " or "; Empty_ writes nothing.
        ''' </summary>
        Public ConditionType As EnumCondition_And_Or
        ''' <summary>
        ''' OpenBracket adds ( right after the connector and CloseBracket adds ) after the value, so
        ''' a group opens on one criterion and closes on the same or a later one.
        ''' </summary>
        Public Position As EnumConditionPosition
        ''' <summary>
        ''' ContainsType is read only when Operation is Contains, where it chooses how the search
        ''' words are joined.
        ''' </summary>
        Public ContainsType As EnumCondition_And_Or

        ''' <summary>
        ''' Leaves each field at its default: each enum field starts at zero and KeyValue at a bare
        ''' Object, so the caller must set the fields before handing the criterion to GetDataTable.
        ''' </summary>
        Public Sub New()

        End Sub
        ''' <summary>
        ''' The optional arguments give an and-joined condition without brackets, which fits a
        ''' single condition; ContainsSearchType matters only when Operation_ is Contains.
        ''' </summary>
        Public Sub New(ByVal Column As EnumColumns, ByVal DataType_ As EnumDataType, ByVal Value As Object, ByVal Operation_ As EnumOperation,
                       Optional ByVal CondType As EnumCondition_And_Or = EnumCondition_And_Or.And_,
                       Optional ByVal ConditionPosition As EnumConditionPosition = EnumConditionPosition.NoBrackets,
                       Optional ByVal ContainsSearchType As EnumCondition_And_Or = EnumCondition_And_Or.And_)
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
    ''' One IMLCs row. Text fields start as empty strings, so unread or NULL columns never come back
    ''' as Nothing.
    ''' </summary>
    Public Class IMLCInfo
        ''' <summary>
        ''' 0 means no row. LoadItem leaves it at 0 on a miss, and GetDataTable's fixed
        ''' Serial&lt;&gt;0 condition never returns a row with serial 0.
        ''' </summary>
        Public Serial As Integer
        Public Name As String = ""
        Public Supplierinvoiceno As String = ""
        Public Supplierproformano As String = ""
        Public Remarks As String = ""
        ''' <summary>
        ''' Bank, Country, Imcontract, Scode and Status are plain Integers, so a NULL in the table
        ''' and a stored 0 read the same once loaded.
        ''' </summary>
        Public Bank As Integer
        ''' <summary>
        ''' The date-named fields other than Servernow are Integers, so their columns must convert
        ''' to Integer when LoadItem and GetListDataObj assign them.
        ''' </summary>
        Public Estfreightdate As Integer
        Public Actualfreightdate As Integer
        Public Blno As String = ""
        Public Ffname As String = ""
        Public Sealinename As String = ""
        Public Loadingport As String = ""
        Public Arrivalport As String = ""
        ''' <summary>
        ''' The only Decimal field. The shared item-table properties at the end divide prices by a
        ''' document's coinrate, not by this field.
        ''' </summary>
        Public Coinrate As Decimal
        Public Customsbroker As String = ""
        Public Country As Integer
        Public Customsdocno As String = ""
        Public Estdeliverydate As Integer
        Public Actualdeliverydate As Integer
        Public Imcontract As Integer
        Public Scode As Integer
        ''' <summary>
        ''' Left at Date's default, 1/1/0001, when the column is NULL or was not selected.
        ''' </summary>
        Public Servernow As Date
        Public Status As Integer
    End Class


#Region "3- Select Single Data Object Function"
    ''' <summary>
    ''' Returns a fresh IMLCInfo with default fields (Serial 0, empty strings) when no row has that
    ''' serial. Returns Nothing when the query fails. With UpdateInternalObj the result replaces the
    ''' cache the properties read, even when it is Nothing.
    ''' </summary>
    Public Function LoadItem(ByVal Serial As Integer, Optional UpdateInternalObj As Boolean = True) As IMLCInfo
        ' Made before the query so a miss still returns a record with defaults and Serial 0; only
        ' the Catch replaces it with Nothing.
        Dim obj As New IMLCInfo
        Using con As SqlConnection = New SqlConnection(ConStr)
            ' The serial is a parameter and select * reads every column, so each column named
            ' below must exist in the table, or r.Item throws and the load returns Nothing.
            Using cmdselect As SqlCommand = New SqlCommand("select * from [IMLCs] where [" & GetColumnName(EnumColumns.Serial) & "]=@Serial", con)
                cmdselect.Parameters.AddWithValue("@Serial", Serial)
                Try
                    con.Open()
                    ' The reader is not in a Using of its own; on the success path it is closed
                    ' below, and on an exception the command and connection Using blocks end the
                    ' work.
                    Dim r As SqlDataReader = cmdselect.ExecuteReader
                    ' Only the first row is read; any further row with the same serial is ignored.
                    If r.Read Then
                        ' Serial is taken from the argument; the row's own Serial column is not
                        ' read.
                        obj.Serial = Serial
                        With obj
                            ' NULL columns keep the IMLCInfo defaults: an empty string for text, 0
                            ' for numbers and the Date default for Servernow.
                            If Not IsDBNull(r.Item(GetColumnName(EnumColumns.Name))) Then .Name = r.Item(GetColumnName(EnumColumns.Name))
                            If Not IsDBNull(r.Item(GetColumnName(EnumColumns.Supplierinvoiceno))) Then .Supplierinvoiceno = r.Item(GetColumnName(EnumColumns.Supplierinvoiceno))
                            If Not IsDBNull(r.Item(GetColumnName(EnumColumns.Supplierproformano))) Then .Supplierproformano = r.Item(GetColumnName(EnumColumns.Supplierproformano))
                            If Not IsDBNull(r.Item(GetColumnName(EnumColumns.Remarks))) Then .Remarks = r.Item(GetColumnName(EnumColumns.Remarks))
                            If Not IsDBNull(r.Item(GetColumnName(EnumColumns.Bank))) Then .Bank = r.Item(GetColumnName(EnumColumns.Bank))
                            If Not IsDBNull(r.Item(GetColumnName(EnumColumns.Estfreightdate))) Then .Estfreightdate = r.Item(GetColumnName(EnumColumns.Estfreightdate))
                            If Not IsDBNull(r.Item(GetColumnName(EnumColumns.Actualfreightdate))) Then .Actualfreightdate = r.Item(GetColumnName(EnumColumns.Actualfreightdate))
                            If Not IsDBNull(r.Item(GetColumnName(EnumColumns.Blno))) Then .Blno = r.Item(GetColumnName(EnumColumns.Blno))
                            If Not IsDBNull(r.Item(GetColumnName(EnumColumns.Ffname))) Then .Ffname = r.Item(GetColumnName(EnumColumns.Ffname))
                            If Not IsDBNull(r.Item(GetColumnName(EnumColumns.Sealinename))) Then .Sealinename = r.Item(GetColumnName(EnumColumns.Sealinename))
                            If Not IsDBNull(r.Item(GetColumnName(EnumColumns.Loadingport))) Then .Loadingport = r.Item(GetColumnName(EnumColumns.Loadingport))
                            If Not IsDBNull(r.Item(GetColumnName(EnumColumns.Arrivalport))) Then .Arrivalport = r.Item(GetColumnName(EnumColumns.Arrivalport))
                            If Not IsDBNull(r.Item(GetColumnName(EnumColumns.Coinrate))) Then .Coinrate = r.Item(GetColumnName(EnumColumns.Coinrate))
                            If Not IsDBNull(r.Item(GetColumnName(EnumColumns.Customsbroker))) Then .Customsbroker = r.Item(GetColumnName(EnumColumns.Customsbroker))
                            If Not IsDBNull(r.Item(GetColumnName(EnumColumns.Country))) Then .Country = r.Item(GetColumnName(EnumColumns.Country))
                            If Not IsDBNull(r.Item(GetColumnName(EnumColumns.Customsdocno))) Then .Customsdocno = r.Item(GetColumnName(EnumColumns.Customsdocno))
                            If Not IsDBNull(r.Item(GetColumnName(EnumColumns.Estdeliverydate))) Then .Estdeliverydate = r.Item(GetColumnName(EnumColumns.Estdeliverydate))
                            If Not IsDBNull(r.Item(GetColumnName(EnumColumns.Actualdeliverydate))) Then .Actualdeliverydate = r.Item(GetColumnName(EnumColumns.Actualdeliverydate))
                            If Not IsDBNull(r.Item(GetColumnName(EnumColumns.Imcontract))) Then .Imcontract = r.Item(GetColumnName(EnumColumns.Imcontract))
                            If Not IsDBNull(r.Item(GetColumnName(EnumColumns.Scode))) Then .Scode = r.Item(GetColumnName(EnumColumns.Scode))
                            ' Servernow arrives as the column's date value; only NULL leaves the
                            ' 1/1/0001 default.
                            If Not IsDBNull(r.Item(GetColumnName(EnumColumns.Servernow))) Then .Servernow = r.Item(GetColumnName(EnumColumns.Servernow))
                            If Not IsDBNull(r.Item(GetColumnName(EnumColumns.Status))) Then .Status = r.Item(GetColumnName(EnumColumns.Status))
                        End With
                    End If
                    ' The reader is closed before the connection, the order SqlClient needs for
                    ' the connection to be reused.
                    r.Close() : r = Nothing
                    con.Close()
                Catch ex As Exception
                    ' The error is logged, not thrown. Callers tell a failure (Nothing) from a
                    ' miss (a record with Serial 0) by checking both.
                    LogError(ex, " :: IMLCs.LoadItem")
                    obj = Nothing
                End Try
            End Using
        End Using
        ' A load that found no row still caches the blank record, so later getters return its
        ' defaults without querying again.
        If UpdateInternalObj Then DataObj = obj
        ' The returned object is the same one placed in DataObj, so changes the caller makes to it
        ' show up in the property getters for that serial.
        Return obj
    End Function
#End Region
#Region "4- Save Data Row Function"
    Public Function SaveData(ByVal Serial As Integer,
                              ByVal Name As String,
                              ByVal Supplierinvoiceno As String,
                              ByVal Supplierproformano As String,
                              ByVal Remarks As String,
                              ByVal Bank As Integer,
                              ByVal Estfreightdate As Integer,
                              ByVal Actualfreightdate As Integer,
                              ByVal Blno As String,
                              ByVal Ffname As String,
                              ByVal Sealinename As String,
                              ByVal Loadingport As String,
                              ByVal Arrivalport As String,
                              ByVal Coinrate As Decimal,
                              ByVal Customsbroker As String,
                              ByVal Country As Integer,
                              ByVal Customsdocno As String,
                              ByVal Estdeliverydate As Integer,
                              ByVal Actualdeliverydate As Integer,
                              ByVal Imcontract As Integer,
                              ByVal Scode As Integer,
                              ByVal Status As Integer,
                              Optional ByRef DBTrans As SqlTransaction = Nothing) As SaveResult
        ' Finish is called on every path through the Try below, so the result is set whenever the
        ' method returns normally.
        Dim r As New SaveResult
        Dim con As SqlConnection = Nothing
        Dim UsingTrans As Boolean = False

        ' The transaction decides ownership: with one, its connection is borrowed and must already
        ' be open; without one, this method opens and disposes a connection of its own.
        If IsNothing(DBTrans) Then
            con = New SqlConnection(ConStr)
        Else
            con = DBTrans.Connection
            UsingTrans = True
        End If
        Using cmd As SqlCommand = New SqlCommand("AddIMLC", con)
            cmd.CommandType = CommandType.StoredProcedure
            With cmd.Parameters
                ' Parameter names come from GetColumnName, so each must match an AddIMLC parameter
                ' name exactly; changing a column string there also changes this call.
                .AddWithValue("@" & GetColumnName(EnumColumns.Serial), Serial)
                .AddWithValue("@" & GetColumnName(EnumColumns.Name), Name)
                .AddWithValue("@" & GetColumnName(EnumColumns.Supplierinvoiceno), Supplierinvoiceno)
                .AddWithValue("@" & GetColumnName(EnumColumns.Supplierproformano), Supplierproformano)
                .AddWithValue("@" & GetColumnName(EnumColumns.Remarks), Remarks)
                .AddWithValue("@" & GetColumnName(EnumColumns.Bank), Bank)
                .AddWithValue("@" & GetColumnName(EnumColumns.Estfreightdate), Estfreightdate)
                .AddWithValue("@" & GetColumnName(EnumColumns.Actualfreightdate), Actualfreightdate)
                .AddWithValue("@" & GetColumnName(EnumColumns.Blno), Blno)
                .AddWithValue("@" & GetColumnName(EnumColumns.Ffname), Ffname)
                .AddWithValue("@" & GetColumnName(EnumColumns.Sealinename), Sealinename)
                .AddWithValue("@" & GetColumnName(EnumColumns.Loadingport), Loadingport)
                .AddWithValue("@" & GetColumnName(EnumColumns.Arrivalport), Arrivalport)
                ' A Decimal argument makes AddWithValue send a decimal parameter, just as the
                ' Integer and String arguments around it become int and nvarchar.
                .AddWithValue("@" & GetColumnName(EnumColumns.Coinrate), Coinrate)
                .AddWithValue("@" & GetColumnName(EnumColumns.Customsbroker), Customsbroker)
                .AddWithValue("@" & GetColumnName(EnumColumns.Country), Country)
                .AddWithValue("@" & GetColumnName(EnumColumns.Customsdocno), Customsdocno)
                .AddWithValue("@" & GetColumnName(EnumColumns.Estdeliverydate), Estdeliverydate)
                .AddWithValue("@" & GetColumnName(EnumColumns.Actualdeliverydate), Actualdeliverydate)
                .AddWithValue("@" & GetColumnName(EnumColumns.Imcontract), Imcontract)
                .AddWithValue("@" & GetColumnName(EnumColumns.Scode), Scode)
                .AddWithValue("@" & GetColumnName(EnumColumns.Status), Status)
                ' AddIMLC must declare @newcode as an output parameter; its value is read only
                ' when Serial is 0.
                Dim newcode = .Add("@newcode", SqlDbType.Int)
                newcode.Direction = ParameterDirection.Output
            End With

            ' A command on a connection with a pending transaction must be enlisted in it,
            ' otherwise SqlClient refuses to execute the command.
            If UsingTrans Then cmd.Transaction = DBTrans
            Try
                If Not UsingTrans Then con.Open()
                cmd.ExecuteNonQuery()
                ' Example: Serial 0 with @newcode set to 57 returns 57. If the procedure leaves
                ' @newcode NULL, converting DBNull to Integer throws and the general Catch reports
                ' Error_.
                If Serial = 0 Then Serial = cmd.Parameters("@newcode").Value
                ' Closed only when owned; the Finally then disposes it.
                If Not UsingTrans Then con.Close()
                ' The message is empty on success as on failure; only the result code and serial
                ' differ.
                r.Finish(Serial, SoftexDAO.Result.Success, "")
            Catch ex As SqlException
                LogError(ex, " ::IMLCs.SaveData")
                ' 2601 is SQL Server's duplicate-key error on a unique index, and it is reported
                ' as SavedBefore with serial 0. Every other failure reports Error_ with serial 0.
                ' Nothing is thrown, even inside a transaction, so the caller must check the
                ' result before committing.
                If ex.Number = 2601 Then
                    r.Finish(0, SoftexDAO.Result.SavedBefore, "")
                Else
                    r.Finish(0, SoftexDAO.Result.Error_, "")
                End If
            Catch ex As Exception
                ' Failures outside SQL Server, such as an unopened borrowed connection or a failed
                ' output conversion, are also reported as Error_ with serial 0.
                LogError(ex, " ::IMLCs.SaveData")
                r.Finish(0, SoftexDAO.Result.Error_, "")
            Finally
                ' Only a connection this method created is disposed. The connection of a caller's
                ' transaction stays open for the caller.
                If Not UsingTrans Then con.Dispose()
            End Try
        End Using
        Return r
    End Function
#End Region
#Region "5- Delete Data Row Function"
    ''' <summary>
    ''' With a transaction, failure is reported by exception, so Error_ is returned only when
    ''' DeleteItem owns its connection.
    ''' </summary>
    Enum EnumDeleteIMLC
        Error_
        Success
    End Enum
    Public Function DeleteItem(ByVal Serial As Integer, Optional ByRef DBTrans As SqlTransaction = Nothing) As EnumDeleteIMLC
        ' Error_ is the enum's zero value, so delres stays Error_ unless success is set.
        Dim delres As EnumDeleteIMLC
        Dim con As SqlConnection = Nothing
        Dim UsingTrans As Boolean = False
        If IsNothing(DBTrans) Then
            con = New SqlConnection(ConStr)
        Else
            con = DBTrans.Connection
            UsingTrans = True
        End If

        Using cmd As New SqlCommand("DeleteIMLC", con)
            cmd.CommandType = CommandType.StoredProcedure
            With cmd.Parameters
                ' Output parameters of type nvarchar need a size; 100 characters is the most of
                ' the procedure's reply that comes back here.
                .Add("@errtxt", SqlDbType.NVarChar, 100).Direction = ParameterDirection.Output
                ' The parameter name @Serial is written out here rather than built by
                ' GetColumnName.
                .AddWithValue("@Serial", Serial)
            End With
            Dim ErrTxtRes As String
            Try
                ' Only a borrowed connection is enlisted; an owned one is opened instead and the
                ' procedure runs without a transaction.
                If UsingTrans Then
                    cmd.Transaction = DBTrans
                Else
                    con.Open()
                End If
                cmd.ExecuteNonQuery()
                If Not UsingTrans Then con.Close()
                ' Output parameter values stay on the command after the connection closes, so
                ' reading @errtxt after Close works.
                ErrTxtRes = cmd.Parameters("@errtxt").Value.ToString
                ' The test is on text, so DBNull, which gives an empty string, or any other reply,
                ' including 1 with spaces, counts as failure.
                If ErrTxtRes = "1" Then
                    delres = EnumDeleteIMLC.Success
                Else
                    If UsingTrans Then
                        ' This throw lands in the Catch below, which logs it and throws a new
                        ' exception to the caller.
                        Throw New Exception
                    End If
                End If
            Catch ex As Exception
                LogError(ex, " ::IMLCs.DeleteItem")
                If UsingTrans Then
                    ' This exception carries no message and no inner exception; the detail exists
                    ' only in what LogError recorded.
                    Throw New Exception
                Else
                    ' The failure is absorbed here and reported by the return value alone.
                    delres = EnumDeleteIMLC.Error_
                End If
            Finally
                ' Disposal also closes the owned connection when an exception skipped the Close
                ' above.
                If Not UsingTrans Then con.Dispose()
            End Try
        End Using
        Return delres
    End Function

    ''' <summary>
    ''' Deletes every serial in one transaction, so either all of them go or none. With a caller's
    ''' transaction, the first failure is thrown and rollback is left to the caller. An empty list
    ''' deletes nothing and returns True.
    ''' </summary>
    Public Function DeleteSomeItems(ByVal Serials As List(Of Integer), Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean
        ' Stays False unless every delete and, when owned, the commit succeed.
        Dim done As Boolean = False
        Dim con As SqlConnection = Nothing
        Dim UsingTrans As Boolean = False

        If IsNothing(DBTrans) Then
            con = New SqlConnection(ConStr)
        Else
            con = DBTrans.Connection
            UsingTrans = True
        End If

        Try
            ' Without a caller's transaction, one is started here and passed to each DeleteItem,
            ' which makes DeleteItem throw on failure and so ends the loop at the first serial
            ' that fails.
            If Not UsingTrans Then
                con.Open()
                ' DBTrans is ByRef, so the caller's variable holds this transaction during the call.
                ' It is set back to Nothing once committed or rolled back.
                DBTrans = con.BeginTransaction
            End If
            ' Serials are deleted in list order. A duplicate serial reaches DeleteItem twice, and
            ' the second call succeeds or fails depending on what DeleteIMLC replies for a row
            ' already gone.
            For Each Serial In Serials
                ' Inside a transaction DeleteItem throws on failure, so this check only covers a
                ' non-success value that comes back without an exception.
                If DeleteItem(Serial, DBTrans) <> EnumDeleteIMLC.Success Then
                    ' Thrown so that the Catch below rolls back whatever this loop has already
                    ' deleted.
                    Throw New Exception
                End If
            Next
            If Not UsingTrans Then
                ' The commit comes only after the whole list, so a failure at any serial undoes
                ' the earlier deletes as well.
                DBTrans.Commit()
                DBTrans = Nothing
                con.Close()
            End If
            done = True
        Catch ex As Exception
            LogError(ex, " ::IMLCs.DeleteSomeItems")
            done = False
            ' The caller's transaction is left open for the caller to roll back; only a bare
            ' Exception is thrown, and the detail is in the log.
            If UsingTrans Then
                Throw New Exception
            Else
                ' DBTrans can still be Nothing here if Open or BeginTransaction failed, hence the
                ' check before Rollback.
                If Not IsNothing(DBTrans) Then DBTrans.Rollback()
                DBTrans = Nothing
                ' Dispose also closes the connection that the failed attempt left open.
                con.Dispose()
            End If
        End Try
        Return done
    End Function

    ''' <summary>
    ''' Reads the matching serials first, inside the same transaction, then deletes them through the
    ''' list overload. When no row matches, it returns True.
    ''' </summary>
    Public Function DeleteSomeItems(ByVal Filters As List(Of Criteria), Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean
        Dim done As Boolean = False

        ' Only Serial is selected, which is all the list overload needs.
        Dim Cols As New List(Of EnumColumns)
        Cols.Add(EnumColumns.Serial)

        Dim Serials As New List(Of Integer)
        ' DBTrans is passed by name to the ByRef parameter, so the read joins the caller's
        ' transaction when there is one; without one, GetDataTable reads on its own connection and
        ' the delete then opens another.
        Dim Ds As DataSet = GetDataTable(Cols, Filters, DBTrans:=DBTrans)
        ' A successful Fill always creates the result table, even with no rows, so Tables.Count is
        ' 0 only when the read failed without a transaction; that case returns False.
        If Ds.Tables.Count = 0 Then Return False
        For Each Row As DataRow In Ds.Tables(0).Rows
            ' Each row's Object value converts implicitly to Integer for the list.
            Serials.Add(Row(GetColumnName(EnumColumns.Serial)))
        Next
        If DeleteSomeItems(Serials, DBTrans) Then
            done = True
        End If

        Return done
    End Function
#End Region
#Region "2- Get Datatable Function"
    ''' <summary>
    ''' Builds one SELECT from the columns, filters, grouping, sorting and paging options. Text,
    ''' range and other filter values go in as parameters, while Int and list values are written
    ''' into the text. The result tables are renamed d0, d1 and so on.
    ''' </summary>
    Public Function GetDataTable(ByVal Cols As List(Of EnumColumns),
                                 ByVal Filters As List(Of Criteria),
                                Optional ByVal RowNumber As RangeInfo = Nothing,
                                Optional ByVal ResultsCount As Integer = 0,
                                Optional ByVal SortColumns As List(Of SortColumn) = Nothing,
                                Optional ByVal RandomResults As Boolean = False,
                                Optional ByVal GroupBy As List(Of EnumColumns) = Nothing,
                                Optional ByRef DBTrans As SqlTransaction = Nothing) As DataSet

        ' sqlstr collects the whole statement and PList the parameters Getfilters creates; both
        ' are handed to the command only after the text is complete.
        Dim sqlstr As New StringBuilder
        Dim PList As New List(Of SqlParameter)  'Parameters List
        Dim WithPaging As Boolean = False

        ' Paging needs RowNumber to be set and enabled. Without paging, ResultsCount becomes a
        ' plain TOP.
        If Not IsNothing(RowNumber) Then
            If RowNumber.Enable Then WithPaging = True
        End If

        With sqlstr
            'Start Select and top max results count first
            If WithPaging Then
                ' The paged form computes RowNumber in a common table expression named tbl,
                ' because the window function's alias can only be filtered in an outer query.
                .Append("with tbl as (select ")
            Else
                .Append("select ")
                ' Example: ResultsCount 5 with Cols Serial and Name gives "select  top 5
                ' Serial,Name From [IMLCs] where Serial<>0 " before the filters.
                If ResultsCount > 0 Then .Append(" top ").Append(ResultsCount).Append(" ")
            End If
            'Select Wanted Columns
            For Each Column In Cols
                ' Columns go unbracketed in the given order, and the DataTable columns take these
                ' names. Cols needs at least one entry: with none, the paging fallback reads
                ' Cols.Item(0) and the plain form's Remove cuts the space after select.
                .Append(GetColumnName(Column)).Append(",")
            Next

            If WithPaging Then
                'row number calculate for paging process
                .Append("Row_number() over ( order by ")
                ' Starts True and is cleared when no sort list applies, which sends control to the
                ' serial fallback below.
                Dim Colfound As Boolean = True
                If Not IsNothing(SortColumns) Then
                    If SortColumns.Count > 0 Then
                        ' Example: Name descending gives " order by [Name] desc", and cutting the
                        ' ten characters of " order by " leaves "[Name] desc" for the over clause.
                        ' RandomResults adds ",newid()" here too, so numbering among rows with
                        ' equal keys can differ from call to call.
                        .Append(GetSortQuery(SortColumns, RandomResults).Substring(" order by ".Length))
                    Else
                        ' An empty sort list lands here, and RandomResults is then ignored because
                        ' GetSortQuery is not called on this path.
                        Colfound = False
                    End If
                Else
                    Colfound = False
                End If
                ' Without sort columns the row numbers follow serial, which the loop finds among the
                ' EnumColumns names, unless a group by leaves serial out.
                If Not Colfound Then 'Order By serial or first column
                    ' The scan runs over the EnumColumns names; because Serial is one of them,
                    ' only the GroupBy test decides whether serial is used.
                    Dim colNames() = System.Enum.GetNames(GetType(EnumColumns))
                    For i = 0 To colNames.Length - 1
                        If colNames(i).ToLower = "serial" AndAlso (IsNothing(GroupBy) OrElse GroupBy.Count = 0 OrElse GroupBy.Contains(EnumColumns.Serial)) Then
                            .Append("serial")
                            Colfound = True
                            Exit For
                        End If
                    Next
                    ' Example: GroupBy Name without Serial and Cols Name gives "Row_number() over
                    ' ( order by Name)".
                    If Not Colfound Then .Append(GetColumnName(Cols.Item(0)))
                End If
                ' The alias RowNumber is what the outer query below filters and orders by.
                .Append(") as 'RowNumber'")
            Else
                ' Without paging, the trailing comma after the last column is removed. With
                ' paging, Row_number follows that comma instead.
                .Remove(.Length - 1, 1)
            End If
            ' Every query's WHERE starts with Serial<>0, so rows with serial 0 are never returned.
            ' Every filter can therefore begin with its own " and " or " or ".
            .Append(" From [IMLCs] where ").Append(GetColumnName(EnumColumns.Serial)).Append("<>0 ")

            'Add Filters
            .Append(Getfilters(Filters, PList))

            'Add Group By Column if needed
            If Not IsNothing(GroupBy) AndAlso GroupBy.Count > 0 Then
                ' Grouped columns are unbracketed like the select list; SQL Server accepts the
                ' query only if every selected column is also grouped.
                .Append(" Group by ")
                For Each Column In GroupBy
                    .Append(GetColumnName(Column)).Append(",")
                Next
                ' Removes the comma after the last grouped column.
                .Remove(.Length - 1, 1)
            End If

            ' Sorting is applied here only to the plain query. With paging, the order lives in the
            ' Row_number clause.
            If Not WithPaging Then
                'Sort data randomly or desc or asc ,,,,
                .Append(GetSortQuery(SortColumns, RandomResults))
            Else
                ' Closes the common table expression and starts the outer select that reads tbl.
                .Append(")select ")
                ' This snapshot holds the common table expression plus the trailing "select ". It
                ' has to be taken here, before TOP is appended, or the count query would inherit
                ' the TOP.
                Dim l = .ToString
                ' TOP applies after the RowNumber range: ResultsCount 5 with rows 11 to 20 returns
                ' rows 11 to 15.
                If ResultsCount > 0 Then .Append(" top ").Append(ResultsCount)
                .Append(" * from tbl")
                If RowNumber.Enable Then
                    ' Both bounds are inclusive, so 11 to 20 is ten rows. CInt throws if either
                    ' bound is not numeric.
                    .Append(" where RowNumber between ").Append(CInt(RowNumber.FromValue)).Append(" and ").Append(CInt(RowNumber.ToValue))
                End If
                ' The page comes back in RowNumber order, which follows the sort chosen inside
                ' Row_number.
                .Append(" order by RowNumber")
                ' The count statement reuses the text captured before TOP and the RowNumber range
                ' were added, so RowsCount is the total number of matching rows, not the page
                ' size. Example: Cols Serial and Name, rows 11 to 20, no sort, gives "with tbl as
                ' (select Serial,Name,Row_number() over ( order by serial) as 'RowNumber' From
                ' [IMLCs] where Serial<>0 )select * from tbl where RowNumber between 11 and
                ' 20;with tbl as (...)select  count(*) as RowsCount from tbl". Table d0 then holds
                ' the page and d1 holds one row with the count.
                .Append(";").Append(l).Append(" count(*) as RowsCount from tbl")
                l = Nothing
            End If
        End With
        Dim ds As New DataSet
        Dim Con As SqlConnection = Nothing
        If IsNothing(DBTrans) Then
            Con = New SqlConnection(ConStr)
        Else
            Con = DBTrans.Connection
        End If

        ' The text is final here, so the builder is released.
        Using cmd As New SqlCommand(sqlstr.ToString, Con)
            sqlstr = Nothing
            ' Each parameter is moved from PList into the command. A SqlParameter can belong to
            ' only one collection at a time, so the list is cleared rather than kept.
            If PList.Count > 0 Then
                For Each pr In PList
                    cmd.Parameters.Add(pr)
                Next
                PList.Clear()
            End If
            PList = Nothing
            ' The borrowed connection has a pending transaction, so the command must be enlisted
            ' in it before Fill runs.
            If Not IsNothing(DBTrans) Then cmd.Transaction = DBTrans
            Using da As New SqlDataAdapter(cmd)
                Try
                    ' Fill opens a closed connection and closes it again afterwards, so there is
                    ' no explicit Open. A transaction's connection is already open and stays open.
                    da.Fill(ds)
                    For i = 0 To ds.Tables.Count - 1
                        ' The names d0 and d1 let callers find the page and the count by name; the
                        ' plain form gives only d0.
                        ds.Tables(i).TableName = "d" & i
                    Next
                Catch ex As Exception
                    LogError(ex, " ::IMLCs.GetDataTable")
                    ' With a transaction, the error is thrown again with the full exception text
                    ' so the caller can roll back. Without one, the DataSet is returned as it
                    ' stands after logging, so callers that index Tables(0) must allow for an
                    ' empty set.
                    If Not IsNothing(DBTrans) Then
                        ' The new message is the original's full ToString text, stack trace
                        ' included; the original exception itself is not attached.
                        Throw New Exception(ex.ToString)
                    End If
                End Try
            End Using
        End Using
        Return ds
    End Function
#End Region
#Region "4- Save All Changes in Datatable Rows Function"
    ''' <summary>
    ''' Writes the Added, Modified and Deleted rows of a DataTable to IMLCs in one transaction. One
    ''' INSERT text and one UPDATE text are built from Columns up front; each changed row then runs
    ''' the matching one with its own values as parameters, and Deleted rows go through DeleteItem.
    ''' Each name in Columns must exist both as a table column and as a DataTable column.
    ''' PrimaryColumn must not also be in Columns, or an update would declare its parameter twice.
    ''' Returns True only when every row is written and, when owned, committed.
    ''' </summary>
    Public Function UpdateDataTable(ByRef Tablex As DataTable, ByVal Columns As List(Of EnumColumns), ByVal PrimaryColumn As EnumColumns, Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean
        Dim SaveDataCols = New StringBuilder("Insert Into IMLCs (")
        Dim SaveDataParams As New StringBuilder
        Dim UpdateDataCols = New StringBuilder("Update IMLCs set ")
        Dim Res As Boolean

        For Each Colx In Columns
            ' The insert list is bracketed and the update list is not; both refer to the same
            ' @name parameters.
            SaveDataCols.Append("[").Append(GetColumnName(Colx)).Append("]").Append(",")
            If SaveDataParams.Length <> 0 Then
                SaveDataParams.Append(",")
            End If
            SaveDataParams.Append("@").Append(GetColumnName(Colx))
            ' Example: Columns Name and Bank give "Update IMLCs set Name=@Name,Bank=@Bank" once
            ' the trailing comma is removed.
            UpdateDataCols.Append(GetColumnName(Colx)).Append("=").Append("@").Append(GetColumnName(Colx)).Append(",")
        Next

        ' Removes the comma after the last insert column; Columns must not be empty, or this cuts
        ' the opening parenthesis instead.
        SaveDataCols.Remove(SaveDataCols.Length - 1, 1)
        ' @@identity returns the last identity value created in this session, including one
        ' created by a trigger on another table.
        SaveDataCols.Append(") values (").Append(SaveDataParams.ToString).Append("); set @newcode=@@identity")
        SaveDataParams = Nothing
        UpdateDataCols.Remove(UpdateDataCols.Length - 1, 1)
        ' Example: with PrimaryColumn Serial the update ends in " where Serial=@Serial", and the
        ' insert reads "Insert Into IMLCs ([Name],[Bank]) values (@Name,@Bank); set
        ' @newcode=@@identity".
        UpdateDataCols.Append(" where ").Append(GetColumnName(PrimaryColumn)).Append("=").Append("@").Append(GetColumnName(PrimaryColumn))
        Dim Con As SqlConnection = Nothing
        Dim UsingTrans As Boolean = False
        If IsNothing(DBTrans) Then
            Con = New SqlConnection(ConStr)
        Else
            Con = DBTrans.Connection
            UsingTrans = True
        End If

        Using cmd As New SqlCommand("", Con)
            Try
                If Not UsingTrans Then
                    Con.Open()
                    ' When this method owns the connection it begins the transaction itself and
                    ' stores it in the caller's ByRef DBTrans, so every statement and each
                    ' DeleteItem call share it.
                    DBTrans = Con.BeginTransaction
                End If
                ' Set once for every statement below, whether the transaction is the caller's or
                ' this method's own.
                cmd.Transaction = DBTrans

                ' Statements run in the order the rows sit in Tablex.Rows, so Added, Modified and
                ' Deleted rows are written interleaved as they appear.
                For Each rw As DataRow In Tablex.Rows
                    Select Case rw.RowState
                        ' Unchanged and Detached rows are skipped.
                        Case DataRowState.Modified, DataRowState.Added
                            ' The same command object is reused, so its text and parameters are
                            ' reset for each row.
                            If rw.RowState = DataRowState.Added Then
                                cmd.CommandText = SaveDataCols.ToString
                            Else
                                cmd.CommandText = UpdateDataCols.ToString
                            End If
                            With cmd.Parameters
                                ' Parameters are rebuilt for each row because inserts and updates
                                ' need different parameter sets.
                                .Clear()
                                For Each Colx In Columns
                                    ' A DBNull row value is sent as a DBNull parameter and stores
                                    ' NULL.
                                    .AddWithValue("@" & GetColumnName(Colx), rw.Item(GetColumnName(Colx)))
                                Next
                                If rw.RowState = DataRowState.Added Then
                                    Dim newcode = .Add("@newcode", SqlDbType.Int)
                                    newcode.Direction = ParameterDirection.Output
                                Else
                                    ' Only updates get the key parameter, since the insert text
                                    ' has no where clause.
                                    .AddWithValue("@" & GetColumnName(PrimaryColumn), rw.Item(GetColumnName(PrimaryColumn)))
                                End If
                            End With
                            ' An error here jumps to the Catch, which rolls back every row written
                            ' so far when the transaction is this method's own.
                            cmd.ExecuteNonQuery()
                            ' Read after ExecuteNonQuery because output parameters are filled only
                            ' once the statement has run.
                            If rw.RowState = DataRowState.Added Then
                                ' The new key is always written to the Serial column, whatever
                                ' PrimaryColumn is. Row states are left unchanged and
                                ' AcceptChanges is up to the caller; otherwise a second call
                                ' inserts the Added rows again.
                                rw.Item(GetColumnName(EnumColumns.Serial)) = cmd.Parameters("@newcode").Value
                            End If
                        Case DataRowState.Deleted
                            ' A deleted row can only be read through its Original version.
                            DeleteItem(rw.Item(GetColumnName(EnumColumns.Serial), DataRowVersion.Original), DBTrans)
                    End Select
                Next

                If Not UsingTrans Then
                    ' Cleared after the commit so the caller's variable does not keep a finished
                    ' transaction.
                    DBTrans.Commit()
                    DBTrans = Nothing
                    Con.Close()
                End If
                ' Reached only when every changed row was written.
                Res = True
            Catch ex As Exception
                LogError(ex, " ::IMLCs.UpdateDataTable")
                Res = False
                ' With a caller's transaction the failure is thrown and the rollback is left to
                ' the caller. Otherwise this method rolls back its own transaction.
                If UsingTrans Then
                    ' Thrown without message or inner exception; the caller's transaction is left
                    ' for the caller to roll back.
                    Throw New Exception
                Else
                    If Not IsNothing(DBTrans) Then
                        DBTrans.Rollback()
                        DBTrans = Nothing
                    End If
                    ' Dispose also closes the owned connection the failed batch left open.
                    Con.Dispose()
                End If

            End Try
        End Using
        Return Res
    End Function
#End Region
#Region "5- Get List of objects From DataTable Function"
    ''' <summary>
    ''' Fills only the fields named in Cols; the rest keep their defaults. Random ordering is never
    ''' requested here. Returns Nothing on any error.
    ''' </summary>
    Public Function GetListDataObj(ByVal Cols As List(Of EnumColumns),
                             ByVal Filters As List(Of Criteria),
            Optional ByVal RowNumber As RangeInfo = Nothing,
            Optional ByVal ResultsCount As Integer = 0,
            Optional ByVal SortColumns As List(Of SortColumn) = Nothing,
            Optional ByVal GroupBy As List(Of EnumColumns) = Nothing) As List(Of IMLCInfo)
        ' Filled row by row and set to Nothing by the Catch, so callers must tell Nothing apart
        ' from an empty list.
        Dim li As New List(Of IMLCInfo)
        Try
            ' RandomResults is the skipped argument and DBTrans is not passed, so this always
            ' reads outside any transaction. A failed read returns a DataSet without tables,
            ' Tables(0) then throws, and the method returns Nothing.
            For Each r As DataRow In GetDataTable(Cols, Filters, RowNumber, ResultsCount, SortColumns, , GroupBy).Tables(0).Rows
                Dim ao As New IMLCInfo
                ' Only Cols are read, so the extra RowNumber column of a paged read and the d1
                ' count table are ignored.
                For Each col In Cols
                    ' Example: Cols Serial and Name yield objects with those two fields set and
                    ' every other field at its IMLCInfo default.
                    Select Case col
                        Case EnumColumns.Serial
                            If Not IsDBNull(r.Item(GetColumnName(col))) Then ao.Serial = r.Item(GetColumnName(col))
                        Case EnumColumns.Name
                            If Not IsDBNull(r.Item(GetColumnName(col))) Then ao.Name = r.Item(GetColumnName(col))
                        Case EnumColumns.Supplierinvoiceno
                            If Not IsDBNull(r.Item(GetColumnName(col))) Then ao.Supplierinvoiceno = r.Item(GetColumnName(col))
                        Case EnumColumns.Supplierproformano
                            If Not IsDBNull(r.Item(GetColumnName(col))) Then ao.Supplierproformano = r.Item(GetColumnName(col))
                        Case EnumColumns.Remarks
                            If Not IsDBNull(r.Item(GetColumnName(col))) Then ao.Remarks = r.Item(GetColumnName(col))
                        Case EnumColumns.Bank
                            If Not IsDBNull(r.Item(GetColumnName(col))) Then ao.Bank = r.Item(GetColumnName(col))
                        Case EnumColumns.Estfreightdate
                            If Not IsDBNull(r.Item(GetColumnName(col))) Then ao.Estfreightdate = r.Item(GetColumnName(col))
                        Case EnumColumns.Actualfreightdate
                            If Not IsDBNull(r.Item(GetColumnName(col))) Then ao.Actualfreightdate = r.Item(GetColumnName(col))
                        Case EnumColumns.Blno
                            If Not IsDBNull(r.Item(GetColumnName(col))) Then ao.Blno = r.Item(GetColumnName(col))
                        Case EnumColumns.Ffname
                            If Not IsDBNull(r.Item(GetColumnName(col))) Then ao.Ffname = r.Item(GetColumnName(col))
                        Case EnumColumns.Sealinename
                            If Not IsDBNull(r.Item(GetColumnName(col))) Then ao.Sealinename = r.Item(GetColumnName(col))
                        Case EnumColumns.Loadingport
                            If Not IsDBNull(r.Item(GetColumnName(col))) Then ao.Loadingport = r.Item(GetColumnName(col))
                        Case EnumColumns.Arrivalport
                            If Not IsDBNull(r.Item(GetColumnName(col))) Then ao.Arrivalport = r.Item(GetColumnName(col))
                        Case EnumColumns.Coinrate
                            If Not IsDBNull(r.Item(GetColumnName(col))) Then ao.Coinrate = r.Item(GetColumnName(col))
                        Case EnumColumns.Customsbroker
                            If Not IsDBNull(r.Item(GetColumnName(col))) Then ao.Customsbroker = r.Item(GetColumnName(col))
                        Case EnumColumns.Country
                            If Not IsDBNull(r.Item(GetColumnName(col))) Then ao.Country = r.Item(GetColumnName(col))
                        Case EnumColumns.Customsdocno
                            If Not IsDBNull(r.Item(GetColumnName(col))) Then ao.Customsdocno = r.Item(GetColumnName(col))
                        Case EnumColumns.Estdeliverydate
                            If Not IsDBNull(r.Item(GetColumnName(col))) Then ao.Estdeliverydate = r.Item(GetColumnName(col))
                        Case EnumColumns.Actualdeliverydate
                            If Not IsDBNull(r.Item(GetColumnName(col))) Then ao.Actualdeliverydate = r.Item(GetColumnName(col))
                        Case EnumColumns.Imcontract
                            If Not IsDBNull(r.Item(GetColumnName(col))) Then ao.Imcontract = r.Item(GetColumnName(col))
                        Case EnumColumns.Scode
                            If Not IsDBNull(r.Item(GetColumnName(col))) Then ao.Scode = r.Item(GetColumnName(col))
                        Case EnumColumns.Servernow
                            ' A NULL Servernow keeps the 1/1/0001 default instead of failing the
                            ' conversion.
                            If Not IsDBNull(r.Item(GetColumnName(col))) Then ao.Servernow = r.Item(GetColumnName(col))
                        Case EnumColumns.Status
                            If Not IsDBNull(r.Item(GetColumnName(col))) Then ao.Status = r.Item(GetColumnName(col))
                    End Select
                Next
                ' Objects are added in result order, which follows SortColumns or the paging
                ' order.
                li.Add(ao)
            Next
        Catch ex As Exception
            LogError(ex, " :: IMLCs.GetListDataObj")
            li = Nothing
        End Try
        Return li
    End Function
#End Region
#Region "6- Get Object Function"
    ''' <summary>
    ''' Builds an IMLCInfo from the given values without touching the database or the cache.
    ''' </summary>
    Public Function GetObject(ByVal Serial As Integer,
                              ByVal Name As String,
                              ByVal Supplierinvoiceno As String,
                              ByVal Supplierproformano As String,
                              ByVal Remarks As String,
                              ByVal Bank As Integer,
                              ByVal Estfreightdate As Integer,
                              ByVal Actualfreightdate As Integer,
                              ByVal Blno As String,
                              ByVal Ffname As String,
                              ByVal Sealinename As String,
                              ByVal Loadingport As String,
                              ByVal Arrivalport As String,
                              ByVal Coinrate As Decimal,
                              ByVal Customsbroker As String,
                              ByVal Country As Integer,
                              ByVal Customsdocno As String,
                              ByVal Estdeliverydate As Integer,
                              ByVal Actualdeliverydate As Integer,
                              ByVal Imcontract As Integer,
                              ByVal Scode As Integer,
                              ByVal Servernow As Date,
                              ByVal Status As Integer) As IMLCInfo

        ' Every argument is copied as given, so a Nothing string stays Nothing here instead of
        ' taking the empty-string default of IMLCInfo.
        Dim IMLCx As New IMLCInfo
        With IMLCx
            .Serial = Serial
            .Name = Name
            .Supplierinvoiceno = Supplierinvoiceno
            .Supplierproformano = Supplierproformano
            .Remarks = Remarks
            .Bank = Bank
            .Estfreightdate = Estfreightdate
            .Actualfreightdate = Actualfreightdate
            .Blno = Blno
            .Ffname = Ffname
            .Sealinename = Sealinename
            .Loadingport = Loadingport
            .Arrivalport = Arrivalport
            .Coinrate = Coinrate
            .Customsbroker = Customsbroker
            .Country = Country
            .Customsdocno = Customsdocno
            .Estdeliverydate = Estdeliverydate
            .Actualdeliverydate = Actualdeliverydate
            .Imcontract = Imcontract
            .Scode = Scode
            .Servernow = Servernow
            .Status = Status
        End With
        Return IMLCx

    End Function
#End Region


#Region "Properties"
    ''' <summary>
    ''' Because Name is the Default property, dao(serial) reads and writes Name. The getter returns
    ''' the cached record if there is one, and otherwise loads the row. The setter writes this one
    ''' column when UpdateDB is set and updates the cache when UpdateInternalObj is set; either can
    ''' be switched off.
    ''' </summary>
    Default Public Property Name(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As String
        Get
            ' The cache holds a single record. When DataObj holds this Serial, set by LoadItem, the
            ' cached value is returned.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                ' A cache hit returns without touching the database, so changes made to the row
                ' elsewhere since the load are not seen until another serial evicts the record or
                ' Dispose clears it.
                Return DataObj.Name
            Else
                ' A miss calls LoadItem with its default, which replaces the cache, so reading a
                ' second serial evicts the first. A blank record cached after a miss has Serial 0,
                ' so for any nonzero serial the test above fails again and each later read queries
                ' again.
                Return CheckLoaded(LoadItem(Serial), Serial).Name
            End If
        End Get
        Set(ByVal value As String)
            If UpdateDB Then
                ' The column name goes into the text in brackets while the value goes only as a
                ' parameter, so quotes inside value are stored as data.
                Dim colname As String = GetColumnName(EnumColumns.Name)
                Dim Sqlstr As New StringBuilder("Update IMLCs set ")
                With Sqlstr
                    ' Example: serial 42 gives "Update IMLCs set [Name]=@Name where Serial=42".
                    .Append("[").Append(colname).Append("]=").Append("@").Append(colname)
                    ' Serial is an Integer, so writing it into the text cannot change the
                    ' statement's shape. The new value itself goes in as a parameter.
                    .Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                End With
                Dim Con As SqlConnection = Nothing
                Dim UsingTrans As Boolean = False
                ' The getter ignores DBTrans and reads on its own connection through LoadItem;
                ' only this setter joins the caller's transaction.
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    UsingTrans = True
                End If
                Using cmd As New SqlCommand(Sqlstr.ToString, Con)
                    Sqlstr = Nothing
                    ' A String value goes as nvarchar. value must not be Nothing, since a
                    ' parameter whose value is Nothing is not sent and SQL Server rejects the
                    ' statement.
                    cmd.Parameters.AddWithValue("@" & colname, value)
                    Try
                        If UsingTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        ' A serial with no row updates nothing and raises no error, and the cache
                        ' step below still runs.
                        cmd.ExecuteNonQuery()
                        If Not UsingTrans Then Con.Close()
                    Catch ex As Exception
                        ' Inside a caller's transaction the failure is thrown again without
                        ' logging, so the caller can roll back. Outside one it is logged and
                        ' rethrown, so the cache below is not updated.
                        If UsingTrans Then
                            ' The wrapper keeps the original as InnerException, unlike the bare
                            ' exceptions thrown by the delete methods.
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::IMLCs.Name")
                            ' Throw without an argument keeps the original stack trace.
                            Throw
                        End If
                    Finally
                        If Not UsingTrans Then Con.Dispose()
                    End Try
                End Using
            End If
            ' The database write comes first, so a failed write throws before reaching here and
            ' leaves the cache as it was.
            If UpdateInternalObj Then
                ' Only a cached record with this Serial is changed. Otherwise the cache is
                ' left as it is, and the next get loads the row.
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Name = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same cached getter and single-column setter as Name, for Supplierinvoiceno.
    ''' </summary>
    Public Property Supplierinvoiceno(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As String
        Get
            ' Reading this after reading Name for the same serial costs no query, since LoadItem
            ' cached the whole row.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Supplierinvoiceno
            Else
                ' A failed load makes LoadItem return Nothing and set the cache to Nothing, and
                ' that Nothing is what CheckLoaded receives along with the serial.
                Return CheckLoaded(LoadItem(Serial), Serial).Supplierinvoiceno
            End If
        End Get
        Set(ByVal value As String)
            ' With UpdateDB False the table is skipped and only the cached field changes, so cache
            ' and table can differ until the next load.
            If UpdateDB Then
                Dim colname As String = GetColumnName(EnumColumns.Supplierinvoiceno)
                Dim Sqlstr As New StringBuilder("Update IMLCs set ")
                With Sqlstr
                    .Append("[").Append(colname).Append("]=").Append("@").Append(colname)
                    ' The serial is appended as a number, as in " where Serial=7", so only the row
                    ' with that key is updated.
                    .Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                End With
                Dim Con As SqlConnection = Nothing
                Dim UsingTrans As Boolean = False
                ' Without a transaction each set opens and closes its own connection, so setting
                ' several columns this way costs one round trip each and the changes do not commit
                ' together.
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    UsingTrans = True
                End If
                Using cmd As New SqlCommand(Sqlstr.ToString, Con)
                    Sqlstr = Nothing
                    cmd.Parameters.AddWithValue("@" & colname, value)
                    Try
                        If UsingTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        ' The affected-row count is discarded, so the setter cannot tell an
                        ' updated row from a missing one.
                        cmd.ExecuteNonQuery()
                        If Not UsingTrans Then Con.Close()
                    Catch ex As Exception
                        If UsingTrans Then
                            ' The caller's transaction is neither committed nor disposed here, so
                            ' it stays usable for rollback.
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::IMLCs.Supplierinvoiceno")
                            Throw
                        End If
                    Finally
                        ' Only an owned connection is disposed; a borrowed one must stay open for
                        ' the caller's later statements.
                        If Not UsingTrans Then Con.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                ' With UpdateInternalObj False the table changes but the cached field keeps the
                ' old text, so the getter returns the old value until the record is reloaded.
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Supplierinvoiceno = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same cached getter and single-column setter as Name, for Supplierproformano.
    ''' </summary>
    Public Property Supplierproformano(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As String
        Get
            ' The cache test compares serials only, so it cannot notice that another process
            ' changed the row after the load.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Supplierproformano
            Else
                ' A row whose column is NULL comes back as an empty string, the IMLCInfo default.
                Return CheckLoaded(LoadItem(Serial), Serial).Supplierproformano
            End If
        End Get
        Set(ByVal value As String)
            ' With UpdateDB and UpdateInternalObj both False the setter does nothing at all.
            If UpdateDB Then
                Dim colname As String = GetColumnName(EnumColumns.Supplierproformano)
                Dim Sqlstr As New StringBuilder("Update IMLCs set ")
                With Sqlstr
                    .Append("[").Append(colname).Append("]=").Append("@").Append(colname)
                    ' Example: serial 15 gives "Update IMLCs set
                    ' [Supplierproformano]=@Supplierproformano where Serial=15".
                    .Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                End With
                Dim Con As SqlConnection = Nothing
                Dim UsingTrans As Boolean = False
                ' A borrowed connection must already be open, because Open is called only on an
                ' owned one.
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    UsingTrans = True
                End If
                Using cmd As New SqlCommand(Sqlstr.ToString, Con)
                    Sqlstr = Nothing
                    ' The parameter name matches the placeholder in the text because both are
                    ' built from colname.
                    cmd.Parameters.AddWithValue("@" & colname, value)
                    Try
                        If UsingTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not UsingTrans Then Con.Close()
                    Catch ex As Exception
                        If UsingTrans Then
                            ' Wrapped with the original message so the caller sees the cause and
                            ' can roll back its transaction.
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::IMLCs.Supplierproformano")
                            ' Outside a transaction the same exception reaches the caller after
                            ' logging, stack trace intact.
                            Throw
                        End If
                    Finally
                        If Not UsingTrans Then Con.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                ' A cached record for another serial is left alone; only the table row changed.
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Supplierproformano = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same cached getter and single-column setter as Name, for Remarks.
    ''' </summary>
    Public Property Remarks(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As String
        Get
            ' On a hit the record loaded earlier answers, including a blank one when serial 0 was
            ' asked for.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Remarks
            Else
                ' The whole row is loaded even though only Remarks is returned, so later getters
                ' for this serial need no query.
                Return CheckLoaded(LoadItem(Serial), Serial).Remarks
            End If
        End Get
        Set(ByVal value As String)
            ' The setter writes first and updates the cache second, which keeps the cache from
            ' showing a value the table refused.
            If UpdateDB Then
                Dim colname As String = GetColumnName(EnumColumns.Remarks)
                Dim Sqlstr As New StringBuilder("Update IMLCs set ")
                With Sqlstr
                    .Append("[").Append(colname).Append("]=").Append("@").Append(colname)
                    ' The Integer serial is written into the text; only the new Remarks value is a
                    ' parameter.
                    .Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                End With
                Dim Con As SqlConnection = Nothing
                Dim UsingTrans As Boolean = False
                ' Each call decides ownership again from DBTrans, so calls with and without a
                ' transaction can be mixed, but they run on different connections.
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    UsingTrans = True
                End If
                Using cmd As New SqlCommand(Sqlstr.ToString, Con)
                    Sqlstr = Nothing
                    ' An empty string is stored as an empty string, not as NULL.
                    cmd.Parameters.AddWithValue("@" & colname, value)
                    Try
                        If UsingTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        ' On success Close runs before the Finally's Dispose; on an exception
                        ' Dispose alone closes the connection.
                        If Not UsingTrans Then Con.Close()
                    Catch ex As Exception
                        If UsingTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::IMLCs.Remarks")
                            ' Logged once here; inside a transaction nothing is logged at this
                            ' level and the caller handles the exception.
                            Throw
                        End If
                    Finally
                        If Not UsingTrans Then Con.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                ' The cached Remarks changes only when the cached record belongs to this serial.
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Remarks = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same cached getter and single-column setter as Name, for the Integer Bank.
    ''' </summary>
    Public Property Bank(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            ' Bank is an Integer, so a NULL in the table and a real 0 both read back as 0.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Bank
            Else
                ' A serial with no row also returns 0, the IMLCInfo default.
                Return CheckLoaded(LoadItem(Serial), Serial).Bank
            End If
        End Get
        Set(ByVal value As Integer)
            ' NULL cannot be stored through this setter; 0 is written as the number 0.
            If UpdateDB Then
                Dim colname As String = GetColumnName(EnumColumns.Bank)
                Dim Sqlstr As New StringBuilder("Update IMLCs set ")
                With Sqlstr
                    .Append("[").Append(colname).Append("]=").Append("@").Append(colname)
                    ' Example: serial 8 gives "Update IMLCs set [Bank]=@Bank where Serial=8".
                    .Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                End With
                Dim Con As SqlConnection = Nothing
                Dim UsingTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    UsingTrans = True
                End If
                Using cmd As New SqlCommand(Sqlstr.ToString, Con)
                    Sqlstr = Nothing
                    ' An Integer value makes AddWithValue send an int parameter.
                    cmd.Parameters.AddWithValue("@" & colname, value)
                    Try
                        If UsingTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        ' Inside a caller's transaction the change is undone if the caller rolls
                        ' back.
                        cmd.ExecuteNonQuery()
                        If Not UsingTrans Then Con.Close()
                    Catch ex As Exception
                        If UsingTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::IMLCs.Bank")
                            ' The rethrow comes after LogError, so callers outside a transaction
                            ' get the exception and the log holds it too.
                            Throw
                        End If
                    Finally
                        If Not UsingTrans Then Con.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                ' When UpdateDB is set this runs only after a successful write, so the cached Bank
                ' never shows a value the table did not take.
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Bank = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same cached getter and single-column setter as Name, for the Integer Estfreightdate.
    ''' </summary>
    Public Property Estfreightdate(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            ' The stored Integer is returned as read, with no conversion.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Estfreightdate
            Else
                ' Loading for this serial replaces any other cached record.
                Return CheckLoaded(LoadItem(Serial), Serial).Estfreightdate
            End If
        End Get
        Set(ByVal value As Integer)
            ' With UpdateDB False this becomes a cache-only edit, visible only to getters of this
            ' instance.
            If UpdateDB Then
                Dim colname As String = GetColumnName(EnumColumns.Estfreightdate)
                Dim Sqlstr As New StringBuilder("Update IMLCs set ")
                With Sqlstr
                    .Append("[").Append(colname).Append("]=").Append("@").Append(colname)
                    ' Example: serial 3 gives "Update IMLCs set [Estfreightdate]=@Estfreightdate
                    ' where Serial=3".
                    .Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                End With
                Dim Con As SqlConnection = Nothing
                Dim UsingTrans As Boolean = False
                ' DBTrans defaults to Nothing, which makes the setter open its own connection.
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    UsingTrans = True
                End If
                Using cmd As New SqlCommand(Sqlstr.ToString, Con)
                    Sqlstr = Nothing
                    ' Sent as an int parameter because value is an Integer.
                    cmd.Parameters.AddWithValue("@" & colname, value)
                    Try
                        If UsingTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not UsingTrans Then Con.Close()
                    Catch ex As Exception
                        If UsingTrans Then
                            ' Nothing is lost by wrapping: the original exception becomes the
                            ' InnerException.
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::IMLCs.Estfreightdate")
                            Throw
                        End If
                    Finally
                        If Not UsingTrans Then Con.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                ' Changes the cached value only when this serial is the cached one.
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Estfreightdate = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same cached getter and single-column setter as Name, for the Integer Actualfreightdate.
    ''' </summary>
    Public Property Actualfreightdate(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            ' A hit makes no query at all.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Actualfreightdate
            Else
                ' On a miss the row is loaded and cached in full.
                Return CheckLoaded(LoadItem(Serial), Serial).Actualfreightdate
            End If
        End Get
        Set(ByVal value As Integer)
            ' The update touches only this column; Estfreightdate and every other column keep
            ' their stored values.
            If UpdateDB Then
                Dim colname As String = GetColumnName(EnumColumns.Actualfreightdate)
                Dim Sqlstr As New StringBuilder("Update IMLCs set ")
                With Sqlstr
                    .Append("[").Append(colname).Append("]=").Append("@").Append(colname)
                    ' Example: serial 12 gives "Update IMLCs set
                    ' [Actualfreightdate]=@Actualfreightdate where Serial=12".
                    .Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                End With
                Dim Con As SqlConnection = Nothing
                Dim UsingTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    ' The borrowed connection belongs to the caller and is never closed here.
                    UsingTrans = True
                End If
                Using cmd As New SqlCommand(Sqlstr.ToString, Con)
                    Sqlstr = Nothing
                    cmd.Parameters.AddWithValue("@" & colname, value)
                    Try
                        If UsingTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        ' Zero affected rows is not treated as an error.
                        cmd.ExecuteNonQuery()
                        If Not UsingTrans Then Con.Close()
                    Catch ex As Exception
                        If UsingTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::IMLCs.Actualfreightdate")
                            ' The same exception object is rethrown after logging.
                            Throw
                        End If
                    Finally
                        If Not UsingTrans Then Con.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                ' Both flags default to True, so a plain assignment such as
                ' dao.Actualfreightdate(12) = 5 writes both the table and the cache.
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Actualfreightdate = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same cached getter and single-column setter as Name, for Blno.
    ''' </summary>
    Public Property Blno(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As String
        Get
            ' Blno is read from the cached record when the serials match.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Blno
            Else
                ' A NULL Blno comes back as an empty string.
                Return CheckLoaded(LoadItem(Serial), Serial).Blno
            End If
        End Get
        Set(ByVal value As String)
            ' UpdateDB False skips every database step below and goes straight to the cache
            ' update.
            If UpdateDB Then
                Dim colname As String = GetColumnName(EnumColumns.Blno)
                Dim Sqlstr As New StringBuilder("Update IMLCs set ")
                With Sqlstr
                    .Append("[").Append(colname).Append("]=").Append("@").Append(colname)
                    ' Example: serial 20 gives "Update IMLCs set [Blno]=@Blno where Serial=20".
                    .Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                End With
                Dim Con As SqlConnection = Nothing
                Dim UsingTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    UsingTrans = True
                End If
                Using cmd As New SqlCommand(Sqlstr.ToString, Con)
                    Sqlstr = Nothing
                    ' The text goes as an nvarchar parameter, so it is stored exactly as given.
                    cmd.Parameters.AddWithValue("@" & colname, value)
                    Try
                        If UsingTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not UsingTrans Then Con.Close()
                    Catch ex As Exception
                        If UsingTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::IMLCs.Blno")
                            ' Outside a transaction the caller receives the original exception
                            ' after it is logged.
                            Throw
                        End If
                    Finally
                        If Not UsingTrans Then Con.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                ' The cached Blno follows the table only for the cached serial.
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Blno = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same cached getter and single-column setter as Name, for Ffname.
    ''' </summary>
    Public Property Ffname(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As String
        Get
            ' Served from the cache without a query when this serial is cached.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Ffname
            Else
                ' A miss loads and caches the whole row before Ffname is read from it.
                Return CheckLoaded(LoadItem(Serial), Serial).Ffname
            End If
        End Get
        Set(ByVal value As String)
            ' The one-column update leaves other columns untouched, unlike SaveData, which sends
            ' every column but Servernow.
            If UpdateDB Then
                Dim colname As String = GetColumnName(EnumColumns.Ffname)
                Dim Sqlstr As New StringBuilder("Update IMLCs set ")
                With Sqlstr
                    .Append("[").Append(colname).Append("]=").Append("@").Append(colname)
                    ' Example: serial 9 gives "Update IMLCs set [Ffname]=@Ffname where Serial=9".
                    .Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                End With
                Dim Con As SqlConnection = Nothing
                Dim UsingTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    UsingTrans = True
                End If
                Using cmd As New SqlCommand(Sqlstr.ToString, Con)
                    Sqlstr = Nothing
                    ' The parameter is named @Ffname to match the placeholder built from colname.
                    cmd.Parameters.AddWithValue("@" & colname, value)
                    Try
                        If UsingTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not UsingTrans Then Con.Close()
                    Catch ex As Exception
                        If UsingTrans Then
                            ' Inside a transaction the wrapped exception is thrown without
                            ' logging.
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::IMLCs.Ffname")
                            Throw
                        End If
                    Finally
                        If Not UsingTrans Then Con.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                ' Skipped when the cache holds another serial; the next read of this serial then
                ' loads the new value from the table.
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Ffname = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same cached getter and single-column setter as Name, for Sealinename.
    ''' </summary>
    Public Property Sealinename(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As String
        Get
            ' A hit returns the cached text, even if the table changed since.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Sealinename
            Else
                ' A miss or a missing row yields an empty string through the IMLCInfo default.
                Return CheckLoaded(LoadItem(Serial), Serial).Sealinename
            End If
        End Get
        Set(ByVal value As String)
            ' The database step runs only when UpdateDB is True, its default.
            If UpdateDB Then
                Dim colname As String = GetColumnName(EnumColumns.Sealinename)
                Dim Sqlstr As New StringBuilder("Update IMLCs set ")
                With Sqlstr
                    .Append("[").Append(colname).Append("]=").Append("@").Append(colname)
                    ' Example: serial 30 gives "Update IMLCs set [Sealinename]=@Sealinename where
                    ' Serial=30".
                    .Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                End With
                Dim Con As SqlConnection = Nothing
                Dim UsingTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    UsingTrans = True
                End If
                Using cmd As New SqlCommand(Sqlstr.ToString, Con)
                    Sqlstr = Nothing
                    ' The value is passed as data, so its content cannot change the statement.
                    cmd.Parameters.AddWithValue("@" & colname, value)
                    Try
                        If UsingTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not UsingTrans Then Con.Close()
                    Catch ex As Exception
                        If UsingTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::IMLCs.Sealinename")
                            ' The exception is logged first and then rethrown unchanged.
                            Throw
                        End If
                    Finally
                        If Not UsingTrans Then Con.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                ' The cached record is patched in place only for a matching serial.
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Sealinename = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same cached getter and single-column setter as Name, for Loadingport.
    ''' </summary>
    Public Property Loadingport(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As String
        Get
            ' Served from DataObj when it holds this serial.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Loadingport
            Else
                ' The getter reads outside any transaction, through LoadItem's own connection.
                Return CheckLoaded(LoadItem(Serial), Serial).Loadingport
            End If
        End Get
        Set(ByVal value As String)
            ' With UpdateDB False nothing is sent to the table.
            If UpdateDB Then
                Dim colname As String = GetColumnName(EnumColumns.Loadingport)
                Dim Sqlstr As New StringBuilder("Update IMLCs set ")
                With Sqlstr
                    .Append("[").Append(colname).Append("]=").Append("@").Append(colname)
                    ' Example: serial 4 gives "Update IMLCs set [Loadingport]=@Loadingport where
                    ' Serial=4".
                    .Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                End With
                Dim Con As SqlConnection = Nothing
                Dim UsingTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    UsingTrans = True
                End If
                Using cmd As New SqlCommand(Sqlstr.ToString, Con)
                    Sqlstr = Nothing
                    ' The String value goes as nvarchar.
                    cmd.Parameters.AddWithValue("@" & colname, value)
                    Try
                        If UsingTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not UsingTrans Then Con.Close()
                    Catch ex As Exception
                        If UsingTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            ' The context string names this property so the log shows which column
                            ' failed.
                            LogError(ex, " ::IMLCs.Loadingport")
                            Throw
                        End If
                    Finally
                        If Not UsingTrans Then Con.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                ' After a successful write the cached Loadingport matches the table for this
                ' serial.
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Loadingport = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same cached getter and single-column setter as Name, for Arrivalport.
    ''' </summary>
    Public Property Arrivalport(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As String
        Get
            ' A hit makes no query.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Arrivalport
            Else
                ' The miss path loads the row, which also refreshes the other cached fields.
                Return CheckLoaded(LoadItem(Serial), Serial).Arrivalport
            End If
        End Get
        Set(ByVal value As String)
            ' The write happens before the cache is touched.
            If UpdateDB Then
                Dim colname As String = GetColumnName(EnumColumns.Arrivalport)
                Dim Sqlstr As New StringBuilder("Update IMLCs set ")
                With Sqlstr
                    .Append("[").Append(colname).Append("]=").Append("@").Append(colname)
                    ' Example: serial 11 gives "Update IMLCs set [Arrivalport]=@Arrivalport where
                    ' Serial=11".
                    .Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                End With
                Dim Con As SqlConnection = Nothing
                Dim UsingTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    UsingTrans = True
                End If
                Using cmd As New SqlCommand(Sqlstr.ToString, Con)
                    Sqlstr = Nothing
                    ' Sent as an nvarchar parameter named after the column.
                    cmd.Parameters.AddWithValue("@" & colname, value)
                    Try
                        If UsingTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not UsingTrans Then Con.Close()
                    Catch ex As Exception
                        ' A failure inside a caller's transaction is wrapped and thrown so the
                        ' caller can roll back.
                        If UsingTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::IMLCs.Arrivalport")
                            Throw
                        End If
                    Finally
                        If Not UsingTrans Then Con.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                ' The cache changes only for this serial's record.
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Arrivalport = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same cached getter and single-column setter as Name, for the Decimal Coinrate.
    ''' </summary>
    Public Property Coinrate(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Decimal
        Get
            ' Coinrate is a Decimal, so a NULL column and a stored 0 both read as 0.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Coinrate
            Else
                ' A serial with no row returns 0 as well.
                Return CheckLoaded(LoadItem(Serial), Serial).Coinrate
            End If
        End Get
        Set(ByVal value As Decimal)
            ' UpdateDB False makes this a change to the cached rate only.
            If UpdateDB Then
                Dim colname As String = GetColumnName(EnumColumns.Coinrate)
                Dim Sqlstr As New StringBuilder("Update IMLCs set ")
                With Sqlstr
                    .Append("[").Append(colname).Append("]=").Append("@").Append(colname)
                    ' Example: serial 6 gives "Update IMLCs set [Coinrate]=@Coinrate where
                    ' Serial=6".
                    .Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                End With
                Dim Con As SqlConnection = Nothing
                Dim UsingTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    UsingTrans = True
                End If
                Using cmd As New SqlCommand(Sqlstr.ToString, Con)
                    Sqlstr = Nothing
                    ' A Decimal value makes AddWithValue send a decimal parameter; setting 1.25
                    ' sends 1.25.
                    cmd.Parameters.AddWithValue("@" & colname, value)
                    Try
                        If UsingTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not UsingTrans Then Con.Close()
                    Catch ex As Exception
                        If UsingTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            ' Outside a transaction the failure is logged and the original
                            ' exception rethrown.
                            LogError(ex, " ::IMLCs.Coinrate")
                            Throw
                        End If
                    Finally
                        If Not UsingTrans Then Con.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                ' A successful write followed by this keeps the cached rate equal to the stored
                ' one for this serial.
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Coinrate = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same cached getter and single-column setter as Name, for Customsbroker.
    ''' </summary>
    Public Property Customsbroker(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As String
        Get
            ' A hit returns the cached text without a query.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Customsbroker
            Else
                ' A NULL Customsbroker reads as an empty string.
                Return CheckLoaded(LoadItem(Serial), Serial).Customsbroker
            End If
        End Get
        Set(ByVal value As String)
            ' The database is written only when UpdateDB is True.
            If UpdateDB Then
                Dim colname As String = GetColumnName(EnumColumns.Customsbroker)
                Dim Sqlstr As New StringBuilder("Update IMLCs set ")
                With Sqlstr
                    .Append("[").Append(colname).Append("]=").Append("@").Append(colname)
                    ' Example: serial 17 gives "Update IMLCs set [Customsbroker]=@Customsbroker
                    ' where Serial=17".
                    .Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                End With
                Dim Con As SqlConnection = Nothing
                Dim UsingTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    UsingTrans = True
                End If
                Using cmd As New SqlCommand(Sqlstr.ToString, Con)
                    Sqlstr = Nothing
                    ' Passed as nvarchar data, never as part of the SQL text.
                    cmd.Parameters.AddWithValue("@" & colname, value)
                    Try
                        If UsingTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not UsingTrans Then Con.Close()
                    Catch ex As Exception
                        If UsingTrans Then
                            ' The InnerException of the thrown exception carries the original
                            ' failure.
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::IMLCs.Customsbroker")
                            Throw
                        End If
                    Finally
                        If Not UsingTrans Then Con.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                ' Only the cached record with this serial is patched.
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Customsbroker = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same cached getter and single-column setter as Name, for the Integer Country.
    ''' </summary>
    Public Property Country(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            ' Country is an Integer read from the cache on a hit.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Country
            Else
                ' A NULL column or a missing row both give 0.
                Return CheckLoaded(LoadItem(Serial), Serial).Country
            End If
        End Get
        Set(ByVal value As Integer)
            ' With UpdateDB False the table is not written.
            If UpdateDB Then
                Dim colname As String = GetColumnName(EnumColumns.Country)
                Dim Sqlstr As New StringBuilder("Update IMLCs set ")
                With Sqlstr
                    .Append("[").Append(colname).Append("]=").Append("@").Append(colname)
                    ' Example: serial 2 gives "Update IMLCs set [Country]=@Country where
                    ' Serial=2".
                    .Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                End With
                Dim Con As SqlConnection = Nothing
                Dim UsingTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    UsingTrans = True
                End If
                Using cmd As New SqlCommand(Sqlstr.ToString, Con)
                    Sqlstr = Nothing
                    ' An Integer value is sent as int.
                    cmd.Parameters.AddWithValue("@" & colname, value)
                    Try
                        If UsingTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not UsingTrans Then Con.Close()
                    Catch ex As Exception
                        If UsingTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::IMLCs.Country")
                            ' The caller sees the same exception that was logged.
                            Throw
                        End If
                    Finally
                        If Not UsingTrans Then Con.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                ' The cached Country follows the table only when this serial is the cached one.
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Country = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same cached getter and single-column setter as Name, for Customsdocno.
    ''' </summary>
    Public Property Customsdocno(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As String
        Get
            ' Served from the cache when the serial matches.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Customsdocno
            Else
                ' A missing or NULL value comes back as an empty string.
                Return CheckLoaded(LoadItem(Serial), Serial).Customsdocno
            End If
        End Get
        Set(ByVal value As String)
            ' The update runs only when UpdateDB is True.
            If UpdateDB Then
                Dim colname As String = GetColumnName(EnumColumns.Customsdocno)
                Dim Sqlstr As New StringBuilder("Update IMLCs set ")
                With Sqlstr
                    .Append("[").Append(colname).Append("]=").Append("@").Append(colname)
                    ' Example: serial 25 gives "Update IMLCs set [Customsdocno]=@Customsdocno
                    ' where Serial=25".
                    .Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                End With
                Dim Con As SqlConnection = Nothing
                Dim UsingTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    UsingTrans = True
                End If
                Using cmd As New SqlCommand(Sqlstr.ToString, Con)
                    Sqlstr = Nothing
                    ' The text is sent as a parameter value, stored as given.
                    cmd.Parameters.AddWithValue("@" & colname, value)
                    Try
                        If UsingTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not UsingTrans Then Con.Close()
                    Catch ex As Exception
                        If UsingTrans Then
                            ' Within a transaction the failure is wrapped and thrown without
                            ' logging.
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::IMLCs.Customsdocno")
                            Throw
                        End If
                    Finally
                        If Not UsingTrans Then Con.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                ' The cache changes only for this serial's record.
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Customsdocno = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same cached getter and single-column setter as Name, for the Integer Estdeliverydate.
    ''' </summary>
    Public Property Estdeliverydate(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            ' An Integer read from the cached record on a hit.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Estdeliverydate
            Else
                ' A missing row or NULL column gives 0.
                Return CheckLoaded(LoadItem(Serial), Serial).Estdeliverydate
            End If
        End Get
        Set(ByVal value As Integer)
            ' UpdateDB False leaves the table as it is.
            If UpdateDB Then
                Dim colname As String = GetColumnName(EnumColumns.Estdeliverydate)
                Dim Sqlstr As New StringBuilder("Update IMLCs set ")
                With Sqlstr
                    .Append("[").Append(colname).Append("]=").Append("@").Append(colname)
                    ' Example: serial 14 gives "Update IMLCs set
                    ' [Estdeliverydate]=@Estdeliverydate where Serial=14".
                    .Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                End With
                Dim Con As SqlConnection = Nothing
                Dim UsingTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    UsingTrans = True
                End If
                Using cmd As New SqlCommand(Sqlstr.ToString, Con)
                    Sqlstr = Nothing
                    ' The Integer value is sent as int.
                    cmd.Parameters.AddWithValue("@" & colname, value)
                    Try
                        If UsingTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not UsingTrans Then Con.Close()
                    Catch ex As Exception
                        If UsingTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            ' Logged under this property's name, then rethrown.
                            LogError(ex, " ::IMLCs.Estdeliverydate")
                            Throw
                        End If
                    Finally
                        If Not UsingTrans Then Con.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                ' Runs after a successful write, or directly when UpdateDB is False.
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Estdeliverydate = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same cached getter and single-column setter as Name, for the Integer Actualdeliverydate.
    ''' </summary>
    Public Property Actualdeliverydate(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            ' Served from the cache on a matching serial.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Actualdeliverydate
            Else
                ' A miss loads and caches the whole row.
                Return CheckLoaded(LoadItem(Serial), Serial).Actualdeliverydate
            End If
        End Get
        Set(ByVal value As Integer)
            ' Only this one column is updated.
            If UpdateDB Then
                Dim colname As String = GetColumnName(EnumColumns.Actualdeliverydate)
                Dim Sqlstr As New StringBuilder("Update IMLCs set ")
                With Sqlstr
                    .Append("[").Append(colname).Append("]=").Append("@").Append(colname)
                    ' Example: serial 19 gives "Update IMLCs set
                    ' [Actualdeliverydate]=@Actualdeliverydate where Serial=19".
                    .Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                End With
                Dim Con As SqlConnection = Nothing
                Dim UsingTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    UsingTrans = True
                End If
                Using cmd As New SqlCommand(Sqlstr.ToString, Con)
                    Sqlstr = Nothing
                    ' Sent as an int parameter.
                    cmd.Parameters.AddWithValue("@" & colname, value)
                    Try
                        If UsingTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not UsingTrans Then Con.Close()
                    Catch ex As Exception
                        If UsingTrans Then
                            ' The wrapped exception lets the caller roll back its transaction.
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::IMLCs.Actualdeliverydate")
                            Throw
                        End If
                    Finally
                        If Not UsingTrans Then Con.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                ' The cached value follows the table only for the cached serial.
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Actualdeliverydate = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same cached getter and single-column setter as Name, for the Integer Imcontract.
    ''' </summary>
    Public Property Imcontract(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            ' A hit returns the cached Integer.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Imcontract
            Else
                ' 0 comes back for a NULL column or a missing row.
                Return CheckLoaded(LoadItem(Serial), Serial).Imcontract
            End If
        End Get
        Set(ByVal value As Integer)
            ' The table is written only when UpdateDB is True.
            If UpdateDB Then
                Dim colname As String = GetColumnName(EnumColumns.Imcontract)
                Dim Sqlstr As New StringBuilder("Update IMLCs set ")
                With Sqlstr
                    .Append("[").Append(colname).Append("]=").Append("@").Append(colname)
                    ' Example: serial 5 gives "Update IMLCs set [Imcontract]=@Imcontract where
                    ' Serial=5".
                    .Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                End With
                Dim Con As SqlConnection = Nothing
                Dim UsingTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    UsingTrans = True
                End If
                Using cmd As New SqlCommand(Sqlstr.ToString, Con)
                    Sqlstr = Nothing
                    ' An Integer value is sent as int.
                    cmd.Parameters.AddWithValue("@" & colname, value)
                    Try
                        If UsingTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not UsingTrans Then Con.Close()
                    Catch ex As Exception
                        If UsingTrans Then
                            ' The failure goes to the caller wrapped, with the original kept
                            ' inside.
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::IMLCs.Imcontract")
                            Throw
                        End If
                    Finally
                        If Not UsingTrans Then Con.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                ' Patched only when the cached record has this serial.
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Imcontract = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same cached getter and single-column setter as Name, for the Integer Scode.
    ''' </summary>
    Public Property Scode(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            ' Served from DataObj when it holds this serial.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Scode
            Else
                ' A missing row gives 0.
                Return CheckLoaded(LoadItem(Serial), Serial).Scode
            End If
        End Get
        Set(ByVal value As Integer)
            ' With UpdateDB False only the cache can change.
            If UpdateDB Then
                Dim colname As String = GetColumnName(EnumColumns.Scode)
                Dim Sqlstr As New StringBuilder("Update IMLCs set ")
                With Sqlstr
                    .Append("[").Append(colname).Append("]=").Append("@").Append(colname)
                    ' Example: serial 10 gives "Update IMLCs set [Scode]=@Scode where Serial=10".
                    .Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                End With
                Dim Con As SqlConnection = Nothing
                Dim UsingTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    UsingTrans = True
                End If
                Using cmd As New SqlCommand(Sqlstr.ToString, Con)
                    Sqlstr = Nothing
                    ' An Integer value is sent as int.
                    cmd.Parameters.AddWithValue("@" & colname, value)
                    Try
                        If UsingTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not UsingTrans Then Con.Close()
                    Catch ex As Exception
                        If UsingTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            ' Logged under this property's name before the rethrow.
                            LogError(ex, " ::IMLCs.Scode")
                            Throw
                        End If
                    Finally
                        If Not UsingTrans Then Con.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                ' The cache update happens only for the cached serial.
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Scode = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same cached getter and single-column setter as Name, for the Date Servernow, which SaveData
    ''' never writes.
    ''' </summary>
    Public Property Servernow(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Date
        Get
            ' A hit returns the cached Date without a query.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Servernow
            Else
                ' A missing row or NULL column returns Date's default, 1/1/0001.
                Return CheckLoaded(LoadItem(Serial), Serial).Servernow
            End If
        End Get
        Set(ByVal value As Date)
            ' This setter and UpdateDataTable are the ways this class writes Servernow.
            If UpdateDB Then
                Dim colname As String = GetColumnName(EnumColumns.Servernow)
                Dim Sqlstr As New StringBuilder("Update IMLCs set ")
                With Sqlstr
                    .Append("[").Append(colname).Append("]=").Append("@").Append(colname)
                    ' Example: serial 21 gives "Update IMLCs set [Servernow]=@Servernow where
                    ' Serial=21".
                    .Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                End With
                Dim Con As SqlConnection = Nothing
                Dim UsingTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    UsingTrans = True
                End If
                Using cmd As New SqlCommand(Sqlstr.ToString, Con)
                    Sqlstr = Nothing
                    ' A Date value is sent as a datetime parameter. Date's default, 1/1/0001, lies
                    ' below datetime's range, so setting it fails at execution and the error is
                    ' logged and rethrown.
                    cmd.Parameters.AddWithValue("@" & colname, value)
                    Try
                        If UsingTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not UsingTrans Then Con.Close()
                    Catch ex As Exception
                        If UsingTrans Then
                            ' Inside a transaction the wrapped failure goes straight to the
                            ' caller.
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::IMLCs.Servernow")
                            Throw
                        End If
                    Finally
                        If Not UsingTrans Then Con.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                ' The cached Date changes only for this serial's record.
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Servernow = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same cached getter and single-column setter as Name, for the Integer Status.
    ''' </summary>
    Public Property Status(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            ' Served from the cache when the serial matches.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Status
            Else
                ' A NULL column or a missing row gives 0.
                Return CheckLoaded(LoadItem(Serial), Serial).Status
            End If
        End Get
        Set(ByVal value As Integer)
            ' The write happens only when UpdateDB is True.
            If UpdateDB Then
                Dim colname As String = GetColumnName(EnumColumns.Status)
                Dim Sqlstr As New StringBuilder("Update IMLCs set ")
                With Sqlstr
                    .Append("[").Append(colname).Append("]=").Append("@").Append(colname)
                    ' Example: serial 33 gives "Update IMLCs set [Status]=@Status where
                    ' Serial=33".
                    .Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                End With
                Dim Con As SqlConnection = Nothing
                Dim UsingTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    UsingTrans = True
                End If
                Using cmd As New SqlCommand(Sqlstr.ToString, Con)
                    Sqlstr = Nothing
                    ' An Integer value is sent as int.
                    cmd.Parameters.AddWithValue("@" & colname, value)
                    Try
                        If UsingTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not UsingTrans Then Con.Close()
                    Catch ex As Exception
                        If UsingTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            ' The original exception reaches the caller after it is logged.
                            LogError(ex, " ::IMLCs.Status")
                            Throw
                        End If
                    Finally
                        If Not UsingTrans Then Con.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                ' The cached Status follows the table for this serial only.
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Status = value
            End If
        End Set
    End Property

#End Region


#Region "Functions"
    ''' <summary>
    ''' Returns " order by ..." or an empty string when there are no sort columns and no random
    ''' order. Example: Name descending then Bank gives " order by [Name] desc,[Bank]".
    ''' RandomResults appends ",newid()" to that, so randomness only breaks ties; on its own it
    ''' gives " order by newid() ".
    ''' </summary>
    Private Function GetSortQuery(ByVal SortCols As List(Of SortColumn), Optional ByVal RandomResults As Boolean = False) As String
        Dim Str As New StringBuilder
        With Str
            ' A Nothing or empty list skips straight to the random check.
            If Not IsNothing(SortCols) AndAlso SortCols.Count > 0 Then
                .Append(" order by ")
                For Each Col In SortCols
                    ' Sort columns are bracketed, unlike the select list; IsDesc adds " desc" and
                    ' ascending adds nothing.
                    .Append("[").Append(GetColumnName(Col.Column)).Append("]").Append(IIf(Col.IsDesc, " desc", "")).Append(",")
                Next
                ' Example: " order by [Name] desc,[Bank]," loses its final comma.
                .Remove(.Length - 1, 1)
            End If

            If RandomResults Then
                ' A non-empty builder means a sort list was written, so newid() becomes one more
                ' key after it.
                If Str.Length > 0 Then
                    .Append(",").Append("newid()")
                Else
                    ' The paged form of GetDataTable calls this only with a non-empty sort list,
                    ' so this branch's text reaches only the plain query.
                    .Append(" order by newid() ")
                End If
            End If
        End With

        Return Str.ToString
    End Function
    ''' <summary>
    ''' Turns the criteria into text that follows Serial&lt;&gt;0 and adds the value parameters
    ''' to PList. A Filters value of Nothing returns an empty string.
    ''' </summary>
    Private Function Getfilters(ByVal Filters As List(Of Criteria), ByRef PList As List(Of SqlParameter)) As String
        ' The text grows criterion by criterion; PList is ByRef, so the caller sees every
        ' parameter added.
        Dim str As New StringBuilder
        With str
            If Not IsNothing(Filters) Then
                Dim ShouldApply As Boolean = True
                ' Criteria are written in list order with their connectors and brackets as given,
                ' so the list must read as valid SQL from left to right.
                For Each Crt In Filters
                    ShouldApply = True
                    ' A disabled range drops the whole criterion, including its connector and
                    ' brackets. A RangeValues criterion whose KeyValue is Nothing is still
                    ' applied.
                    If Crt.DataType = EnumDataType.RangeValues AndAlso Not IsNothing(Crt.KeyValue) Then
                        ' The cast throws if KeyValue is not a RangeInfo; a disabled range skips
                        ' everything the criterion would write.
                        ShouldApply = CType(Crt.KeyValue, RangeInfo).Enable
                    End If
                    If ShouldApply Then
                        ' Each criterion writes its connector first. The first criterion still
                        ' needs And_ or OR_ because it follows the fixed Serial<>0 condition.
                        ' Empty_ writes nothing, so it fits only a criterion that directly
                        ' continues the text before it.
                        Select Case Crt.ConditionType
                            ' Example: a first criterion on Name with And_ makes the query read
                            ' "where Serial<>0  and Name", followed by the operator text and
                            ' @Name0.
                            Case EnumCondition_And_Or.And_
                                .Append(" and ")
                            Case EnumCondition_And_Or.OR_
                                .Append(" or ")
                            Case EnumCondition_And_Or.Empty_

                        End Select
                        Select Case Crt.Position
                            ' The bracket opens after the connector, as in " and (Name".
                            Case EnumConditionPosition.OpenBracket
                                .Append("(")
                        End Select
                        Select Case Crt.Operation
                            ' The operator text goes before the opening parenthesis, so the
                            ' fragment reads operator(Column, @Column0).
                            Case EnumOperation.Contains
                                ' For Contains, the column and the parameter go inside the
                                ' operator's parentheses, as operator(Column, @Column). The
                                ' closing parenthesis is added after the value.
                                .Append(GetOperation(Crt.Operation)).Append("(")
                        End Select
                        Select Case Crt.ColName
                            ' No column text is written for NoColumnName.
                            Case EnumColumns.NoColumnName

                            Case Else
                                .Append(GetColumnName(Crt.ColName))
                        End Select
                        Select Case Crt.Operation
                            Case EnumOperation.Contains
                                .Append(", ")
                            ' NO_Operation writes nothing, so the value follows the column
                            ' directly.
                            Case EnumOperation.NO_Operation

                            Case Else
                                ' For every other operation, GetOperation's text sits between
                                ' column and value.
                                .Append(GetOperation(Crt.Operation))
                        End Select
                        Select Case Crt.DataType
                            Case EnumDataType.Txt
                                Select Case Crt.Operation
                                    ' A Contains value is rewritten by GetSearchQuery into the
                                    ' joined word list the operator reads.
                                    Case EnumOperation.Contains
                                        ' The parameter is named after the column and numbered by
                                        ' its place in PList, so one query can carry several text
                                        ' criteria per column.
                                        PList.Add(New SqlParameter("@" & GetColumnName(Crt.ColName) & PList.Count, GetSearchQuery(Crt.KeyValue.ToString, Crt.ContainsType)))
                                    Case Else
                                        ' Any other text operation sends KeyValue's ToString
                                        ' unchanged as the parameter value.
                                        PList.Add(New SqlParameter("@" & GetColumnName(Crt.ColName) & PList.Count, Crt.KeyValue.ToString))
                                End Select

                                ' PList.Count - 1 is the index just used for the new parameter, so
                                ' the text and the name agree; the third parameter overall, on
                                ' Name, is @Name2.
                                .Append("@").Append(GetColumnName(Crt.ColName)).Append(PList.Count - 1)
                            Case EnumDataType.ListOfInteger
                                ' The text GetSerialsStrFromList returns is written into the SQL
                                ' as it is.
                                .Append(GetSerialsStrFromList(Crt.KeyValue))
                            Case EnumDataType.Int
                                ' CInt throws if KeyValue is not numeric, and an Integer written
                                ' as digits cannot change the statement's shape.
                                .Append(CInt(Crt.KeyValue))
                            Case EnumDataType.RangeValues
                                ' Always True here, since only applied criteria reach this Select.
                                If ShouldApply Then
                                    Dim t As RangeInfo = Crt.KeyValue
                                    ' Each bound gets its own parameter, written as "@From And @To",
                                    ' so the criterion's operation must be one that reads correctly
                                    ' with that form.
                                    PList.Add(New SqlParameter("@" & GetColumnName(Crt.ColName) & PList.Count, t.FromValue))
                                    PList.Add(New SqlParameter("@" & GetColumnName(Crt.ColName) & PList.Count, t.ToValue))
                                    ' Example: a Serial range from 5 to 9, with two parameters
                                    ' already in PList, adds @Serial2 and @Serial3 and writes
                                    ' "@Serial2 And @Serial3".
                                    str.Append("@").Append(GetColumnName(Crt.ColName)).Append(PList.Count - 2).Append(" And @").Append(GetColumnName(Crt.ColName)).Append(PList.Count - 1)
                                    t = Nothing
                                End If
                            ' No_DATA writes no value, leaving the fragment to the column and
                            ' operation.
                            Case EnumDataType.No_DATA

                            Case Else
                                ' The SqlParameter constructor infers the SQL type from KeyValue's
                                ' .NET type.
                                PList.Add(New SqlParameter("@" & GetColumnName(Crt.ColName) & PList.Count, Crt.KeyValue))
                                .Append("@").Append(GetColumnName(Crt.ColName)).Append(PList.Count - 1)

                        End Select
                        Select Case Crt.Operation
                            Case EnumOperation.Contains
                                ' Closes the Contains operator's own parenthesis before any group
                                ' bracket.
                                .Append(")")
                        End Select
                        Select Case Crt.Position
                            Case EnumConditionPosition.CloseBracket
                                ' A group bracket closes after the value; the brackets are sent to
                                ' SQL Server exactly as the criteria place them.
                                .Append(")")
                        End Select
                    End If
                Next
            End If

        End With
        Return str.ToString
    End Function
    ''' <summary>
    ''' Joins the search words for a Contains filter. Words split on spaces are joined by "
    ''' And " or " Or " according to ContainsType, and words inside a quoted phrase are joined by "
    ''' near " instead. Example with And_: red car gives "red And car", and "red car" blue, with the
    ''' first two words quoted, gives "red near car" And blue, keeping the quotes.
    ''' </summary>
    Private Function GetSearchQuery(ByVal Str As String, Optional ByVal ContainsType As EnumCondition_And_Or = EnumCondition_And_Or.And_) As String
        Dim s As New StringBuilder
        ' Splitting on spaces with empty entries removed makes runs of spaces count as one; tabs
        ' and other whitespace stay inside words.
        Dim ss() As String = Str.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        Dim i As Integer = 0
        ' True while inside a quoted phrase.
        Dim AddQuots As Boolean = False
        With s
            ' A blank or empty Str gives no words and returns an empty string.
            For i = 0 To ss.Length - 1
                If i <> 0 Then
                    If AddQuots Then
                        ' A quote standing alone as a word gets no connector on either side. So
                        ' the input " red car ", with spaced quotes, still gives "red near car" in
                        ' quotes.
                        If ss(i - 1) <> """" And ss(i) <> """" Then
                            .Append(" near ")
                        End If
                    Else
                        ' Outside a phrase, words are joined according to the criterion's
                        ' ContainsType.
                        Select Case ContainsType
                            Case EnumCondition_And_Or.And_
                                .Append(" And ")
                            Case EnumCondition_And_Or.OR_
                                .Append(" Or ")
                            ' Any other value, such as Empty_, joins with nothing, so red car
                            ' gives "redcar".
                            Case Else

                        End Select
                    End If
                End If
                ' A word with an odd number of quotes toggles the phrase state only after its
                ' connector is
                ' written. The opening word of a phrase is therefore joined with And or Or, and
                ' the closing word with near.
                If (ss(i).Length - ss(i).Replace("""", "").Length) Mod 2 = 1 Then
                    ' Example: a word with one quote at its front starts the phrase only after it
                    ' is written, and the word with the closing quote is joined by near before the
                    ' phrase ends.
                    If AddQuots Then
                        AddQuots = False
                    Else
                        AddQuots = True
                    End If
                End If
                ' Words are appended unchanged, quotes included.
                s.Append(ss(i))
            Next
        End With
        Return s.ToString
    End Function

    ''' <summary>
    ''' Removes common English words and the listed single letters and digits, ignoring case. It
    ''' then collapses whitespace and trims. Example: "The red car" gives "red car".
    ''' </summary>
    Public Function StripNoiseWords(s As String) As String
        ' Every alternative sits between \b boundaries, so only whole words match: "at" is removed
        ' from "look at cat", but the "at" inside "cat" stays.
        Dim exp As String = "\s?\b(?:about|1|after|2|all|also|3|an|4|and|5|another|6|any|7|are|8|as|9|at|0|be|$|because|been|before|"
        exp &= "being|between|both|but|by|came|can|come|could|did|do|does|each|else|for|from|get|got|has|had|he|have|her|here|"
        exp &= "him|himself|his|how|if|in|into|is|it|its|just|like|make|many|me|might|more|most|much|must|my|never|no|now|of|on|"
        exp &= "only|or|other|our|out|over|re|said|same|see|should|since|so|some|still|such|take|than|that|the|their|them|then|"
        exp &= "there|these|they|this|those|through|to|too|under|up|use|very|want|was|way|we|well|were|what|when|where|which|"
        exp &= "while|who|will|with|would|you|your|a|b|c|d|e|f|g|h|i|j|k|l|m|n|o|p|q|r|s|t|u|v|w|x|y|z)\b\s?"
        ' Each match, together with one space on either side, becomes a single space so the
        ' neighbouring words stay apart. The next line collapses any runs of spaces this leaves.
        Dim str1 As String = System.Text.RegularExpressions.Regex.Replace(s, exp, " ", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        ' Example: "room 5 b" loses 5 and b, leaving "room" after this collapse and the trim.
        str1 = System.Text.RegularExpressions.Regex.Replace(str1, "\s+", " ")
        ' Trim removes the space left where a noise word stood at either end.
        Return str1.Trim()
    End Function
#End Region

#Region "IDisposable Support"
    ''' <summary>
    ''' Set on the first Dispose so a later call skips the cleanup.
    ''' </summary>
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Only the cache is cleared. Connections are opened and disposed inside each call, so the
        ' instance holds none.
        If Not Me.disposedValue Then
            ' With the cache cleared, any getter used afterwards loads the row again.
            DataObj = Nothing
        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        ' Tells the runtime not to run a finalizer for this object, since Dispose has already done
        ' the cleanup.
        GC.SuppressFinalize(Me)
    End Sub
#End Region

    ''' <summary>
    ''' Returns the serial of the importing supplier purchase invoice whose Basedocument is this LC,
    ''' or 0 when there is none. When several match, the first row of the unsorted result wins. It
    ''' is Shared, so it uses its own Documents_DAO and needs no instance.
    ''' </summary>
    Public Shared ReadOnly Property GetFinalPurchaseInvoice_DocSerial(_LC As Integer) As Integer
        Get
            ' Starts at 0, which is also the not-found result.
            Dim DocSerial As Integer

            ' Each call builds and disposes its own Documents_DAO from StartupRoutines.DB, so
            ' nothing is shared with any IMLCs_DAO instance or its cache.
            Using Documents_DAO As New Documents_DAO(StartupRoutines.DB.ExposeDbCnString(1234), StartupRoutines.DB.GetDBName())

                Dim Cols As New List(Of Documents_DAO.EnumColumns)
                Dim Filters As New List(Of Documents_DAO.Criteria)
                ' Only the document Serial is selected, read back below as the row's first item.
                Cols.Add(Documents_DAO.EnumColumns.Serial)

                With Filters
                    ' Both criteria must hold: the document type, and the LC serial in
                    ' Basedocument.
                    .Add(New Documents_DAO.Criteria(Documents_DAO.EnumColumns.Doctype, EnumDataType.Int, SystemEnums.EnumDocTypes.Importing_SupplierPurchaseInvoice, EnumOperation.Equal, EnumCondition_And_Or.And_, EnumConditionPosition.NoBrackets, EnumCondition_And_Or.And_))
                    .Add(New Documents_DAO.Criteria(Documents_DAO.EnumColumns.Basedocument, EnumDataType.Int, _LC, EnumOperation.Equal, EnumCondition_And_Or.And_, EnumConditionPosition.NoBrackets, EnumCondition_And_Or.And_))
                End With

                With Documents_DAO.GetDataTable(Cols, Filters, Nothing, 0, Nothing, False, Nothing, Nothing).Tables(0)
                    If .Rows.Count = 0 Then
                        DocSerial = 0
                    Else
                        ' Item(0) is the only selected column, and it converts implicitly to
                        ' Integer.
                        DocSerial = .Rows(0).Item(0)
                    End If
                End With
            End Using
            Return DocSerial
        End Get
    End Property

    ''' <summary>
    ''' Returns the item lines of the LC's final purchase invoice. When there is no invoice, it
    ''' returns an empty table named "d" with no columns, so callers must check it before reading
    ''' columns by name.
    ''' </summary>
    Public Shared ReadOnly Property GetFinalPurchaseInvoice_ItemsDataTable(_LC As Integer, Optional ByVal _ShowValuesInLocalCurrency As Boolean = True) As DataTable
        Get
            ' The item query runs only once the document is found; without one, the method returns
            ' an empty table at once.
            Dim DocSerial As Integer = IMLCs_DAO.GetFinalPurchaseInvoice_DocSerial(_LC)
            If DocSerial = 0 Then Return (New DataTable("d"))

            Using docsViewDao As New Docs_View_DAO(StartupRoutines.DB.ExposeDbCnString(1234), StartupRoutines.DB.GetDBName())

                Dim Cols As New List(Of Docs_View_DAO.EnumColumns)
                Dim Filters As New List(Of Docs_View_DAO.Criteria)

                With Cols
                    ' Price is the only column changed later; the others come back as read.
                    .Add(Docs_View_DAO.EnumColumns.Itemcode)
                    .Add(Docs_View_DAO.EnumColumns.Qty)
                    .Add(Docs_View_DAO.EnumColumns.Qty2)
                    .Add(Docs_View_DAO.EnumColumns.Price)
                    .Add(Docs_View_DAO.EnumColumns.Packsize)
                    .Add(Docs_View_DAO.EnumColumns.Packcode)
                End With

                With Filters
                    ' The single filter on the document serial selects that document's lines.
                    .Add(New Docs_View_DAO.Criteria(Docs_View_DAO.EnumColumns.Document, EnumDataType.Int, DocSerial, EnumOperation.Equal, EnumCondition_And_Or.And_, EnumConditionPosition.NoBrackets, EnumCondition_And_Or.And_))
                End With

                With docsViewDao.GetDataTable(Cols, Filters, Nothing, 0, Nothing, False, Nothing, Nothing).Tables(0)
                    ' When local currency is not wanted, each price is divided by the document's
                    ' coinrate. Example: a price of 1500 with coinrate 1.5 gives 1000. A rate of 1
                    ' skips the loop.
                    If Not _ShowValuesInLocalCurrency Then
                        ' The document is loaded only when conversion is needed, and its coinrate
                        ' divides every price.
                        Dim DocObj = DocumentAccount_Base.GetdocumentDataObject(DocSerial, False, False)
                        If DocObj.coinrate <> 1 Then
                            For Each rw As DataRow In .Rows
                                ' The lookup by "price" finds the Price column because DataTable
                                ' column names are matched without regard to case. A DBNull price
                                ' cannot be divided and throws.
                                rw.Item("price") = rw.Item("price") / DocObj.coinrate
                            Next
                            ' AcceptChanges keeps the converted prices from showing as pending
                            ' edits.
                            .AcceptChanges()
                        End If
                    End If
                    ' Copy gives a table that belongs to no DataSet, so callers can add it to
                    ' their own.
                    Return .Copy
                End With
            End Using
        End Get
    End Property

    ''' <summary>
    ''' Returns the LC's container item lines. Unlike the invoice methods, the table is returned
    ''' still attached to the DAO's DataSet.
    ''' </summary>
    Public Shared ReadOnly Property GetLcContainerItems_ItemsDataTable(_LC As Integer) As DataTable
        Get

            ' Builds its own ImConItems_DAO, disposed when the Using ends.
            Using ImConItems_DAO As New ImConItems_DAO(StartupRoutines.DB.ExposeDbCnString(1234), StartupRoutines.DB.GetDBName())

                Dim Cols As New List(Of ImConItems_DAO.EnumColumns)
                Dim Filters As New List(Of ImConItems_DAO.Criteria)

                With Cols
                    .Add(ImConItems_DAO.EnumColumns.Itemcode)
                    .Add(ImConItems_DAO.EnumColumns.Qty)
                    .Add(ImConItems_DAO.EnumColumns.Packsize)
                    .Add(ImConItems_DAO.EnumColumns.Packcode)
                    .Add(ImConItems_DAO.EnumColumns.Volume)
                    ' Volume and Weight are read in place of the invoice lines' Qty2 and Price.
                    .Add(ImConItems_DAO.EnumColumns.Weight)
                End With

                With Filters
                    ' The container lines are filtered directly by the LC serial, with no document
                    ' lookup first.
                    .Add(New ImConItems_DAO.Criteria(ImConItems_DAO.EnumColumns.Lc, EnumDataType.Int, _LC, EnumOperation.Equal, EnumCondition_And_Or.And_, EnumConditionPosition.NoBrackets, EnumCondition_And_Or.And_))

                End With
                ' No price conversion or copy happens on this path.
                Return ImConItems_DAO.GetDataTable(Cols, Filters, Nothing, 0, Nothing, False, Nothing, Nothing).Tables(0)

            End Using

        End Get
    End Property


    ''' <summary>
    ''' Returns the serial of the LC finalization voucher whose Basedocument is this LC, or 0 when
    ''' there is none. When several match, the first row of the unsorted result wins.
    ''' </summary>
    Public Shared ReadOnly Property GetLCFinalizationVoucher_DocSerial(_LC As Integer) As Integer
        Get
            ' Starts at 0, the not-found result.
            Dim DocSerial As Integer

            ' The same lookup shape as GetFinalPurchaseInvoice_DocSerial, on a fresh
            ' Documents_DAO.
            Using Documents_DAO As New Documents_DAO(StartupRoutines.DB.ExposeDbCnString(1234), StartupRoutines.DB.GetDBName())

                Dim Cols As New List(Of Documents_DAO.EnumColumns)
                Dim Filters As New List(Of Documents_DAO.Criteria)
                Cols.Add(Documents_DAO.EnumColumns.Serial)

                With Filters
                    ' Only the document type differs from the purchase-invoice lookup.
                    .Add(New Documents_DAO.Criteria(Documents_DAO.EnumColumns.Doctype, EnumDataType.Int, SystemEnums.EnumDocTypes.LC_Finalization_Voucher, EnumOperation.Equal, EnumCondition_And_Or.And_, EnumConditionPosition.NoBrackets, EnumCondition_And_Or.And_))
                    .Add(New Documents_DAO.Criteria(Documents_DAO.EnumColumns.Basedocument, EnumDataType.Int, _LC, EnumOperation.Equal, EnumCondition_And_Or.And_, EnumConditionPosition.NoBrackets, EnumCondition_And_Or.And_))
                End With

                With Documents_DAO.GetDataTable(Cols, Filters, Nothing, 0, Nothing, False, Nothing, Nothing).Tables(0)
                    If .Rows.Count = 0 Then
                        DocSerial = 0
                    Else
                        ' The first row's only column, the serial, converts to Integer.
                        DocSerial = .Rows(0).Item(0)
                    End If
                End With
            End Using
            Return DocSerial
        End Get
    End Property


    ''' <summary>
    ''' Returns the finalization voucher's item lines, converted the same way as the purchase
    ''' invoice lines. When there is no voucher, it returns an empty table named "d" with no
    ''' columns.
    ''' </summary>
    Public Shared ReadOnly Property GetLC_FinaliztionVoucher_ItemsDataTable(_LC As Integer, Optional ByVal _ShowValuesInLocalCurrency As Boolean = True) As DataTable
        Get
            ' Found through the voucher lookup above; no voucher gives 0.
            Dim DocSerial As Integer = IMLCs_DAO.GetLCFinalizationVoucher_DocSerial(_LC)
            If DocSerial = 0 Then Return (New DataTable("d"))

            Using docsViewDao As New Docs_View_DAO(StartupRoutines.DB.ExposeDbCnString(1234), StartupRoutines.DB.GetDBName())

                Dim Cols As New List(Of Docs_View_DAO.EnumColumns)
                Dim Filters As New List(Of Docs_View_DAO.Criteria)

                With Cols
                    .Add(Docs_View_DAO.EnumColumns.Itemcode)
                    .Add(Docs_View_DAO.EnumColumns.Qty)
                    .Add(Docs_View_DAO.EnumColumns.Qty2)
                    ' Price is again the one column converted below.
                    .Add(Docs_View_DAO.EnumColumns.Price)
                    .Add(Docs_View_DAO.EnumColumns.Packsize)
                    .Add(Docs_View_DAO.EnumColumns.Packcode)
                End With

                With Filters
                    .Add(New Docs_View_DAO.Criteria(Docs_View_DAO.EnumColumns.Document, EnumDataType.Int, DocSerial, EnumOperation.Equal, EnumCondition_And_Or.And_, EnumConditionPosition.NoBrackets, EnumCondition_And_Or.And_))
                End With

                With docsViewDao.GetDataTable(Cols, Filters, Nothing, 0, Nothing, False, Nothing, Nothing).Tables(0)
                    If Not _ShowValuesInLocalCurrency Then
                        ' The voucher's own coinrate is used, not the purchase invoice's.
                        Dim DocObj = DocumentAccount_Base.GetdocumentDataObject(DocSerial, False, False)
                        ' A rate of exactly 1 leaves the prices as read.
                        If DocObj.coinrate <> 1 Then
                            For Each rw As DataRow In .Rows
                                ' Example: a price of 300 with coinrate 2 becomes 150.
                                rw.Item("price") = rw.Item("price") / DocObj.coinrate
                            Next
                            ' AcceptChanges marks the converted rows as unchanged.
                            .AcceptChanges()
                        End If
                    End If
                    ' The copy is detached from the DAO's DataSet, so the caller can add it to a
                    ' DataSet of its own.
                    Return .Copy
                End With
            End Using
        End Get
    End Property

End Class
