' Keeps a log of user actions in the MCUsersLogs table: each row holds a user code, an entity type
' and side code, free-text details, an action category and type, and remarks. The shared
' AddMCUserLogInTrans_WithoutExceptionHandling entry points create a short-lived instance and
' insert one row through SaveData, usually inside a caller's SqlTransaction. Reads go through
' LoadItem, GetDataTable and GetListDataObj, which build SQL text from EnumColumns via
' GetColumnName, with Criteria and SortColumn lists turned into where and order by parts by
' Getfilters and GetSortQuery. Each write method either opens its own connection or joins the
' caller's transaction, deciding by whether DBTrans is Nothing. The per-column properties share
' the one-row cache in DataObj with LoadItem and Dispose.
Imports System.Data.SqlClient
Imports System.Text
Imports SoftexEngine.Softex_Library_Variables_and_Routines
Imports ActionsLog.Logger_DAO

''' <summary>
''' DAO : Data Access Object Class For [MCUsersLogs] Table
''' </summary>
Public Class MCUsersLogs_DAO
    Inherits SoftexDAO
    Implements IDisposable

#Region "Members"

    ''' <summary>
    ''' This caches one row per instance. LoadItem fills it, the property setters update it when it
    ''' holds their Serial, and Dispose clears it.
    ''' </summary>
    Private DataObj As MCUsersLogInfo = Nothing

#End Region

#Region "Add MCUserLogInTrans"
    ''' <summary>
    ''' Always inserts, because SaveData is called with Serial 0. The entity type and action
    ''' category enums pass as their Integer values. The SaveResult is discarded, so a failed insert
    ''' (logged inside SaveData) is not reported to the caller, and SaveData does not throw even
    ''' inside a transaction.
    ''' </summary>
    Public Shared Sub AddMCUserLogInTrans_WithoutExceptionHandling(ByVal _Scode As Integer, ByVal _EntityType As SystemEnums.EnumEntityType, ByVal _SideCode As Integer, ByVal _Details As String, _
                                   ByVal _ActionCategory As EnumActionCategory, ByVal _ActionType As Integer, ByVal _UserRemarks As String, ByVal _DBTrans As SqlTransaction, _
                                   ByVal _ConnStr As String, ByVal _DBName As String)
        ' The instance lives only for this one insert; Using calls Dispose, which clears the
        ' cached row.
        Using DAOObj As New MCUsersLogs_DAO(_ConnStr, _DBName)
            ' DBTrans goes into SaveData's ByRef parameter, but SaveData never reassigns it, so
            ' the caller's transaction reference is unchanged.
            DAOObj.SaveData(0, _Scode, _EntityType, _SideCode, _Details, _ActionCategory, _ActionType, _UserRemarks, _DBTrans)
        End Using
    End Sub
    ''' <summary>
    ''' Same insert as the overload above, but the connection string and database name come from
    ''' StartupRoutines.DB instead of the caller.
    ''' </summary>
    Public Shared Sub AddMCUserLogInTrans_WithoutExceptionHandling(ByVal Scode_ As Integer, ByVal EntityType_ As SystemEnums.EnumEntityType, ByVal SideCode_ As Integer, ByVal Details_ As String, _
                               ByVal ActionCategory_ As EnumActionCategory, ByVal ActionType_ As Integer, ByVal UserRemarks_ As String, ByVal DBTrans_ As SqlTransaction)
        ' Forwards every argument unchanged, adding only the two connection values.
        AddMCUserLogInTrans_WithoutExceptionHandling(Scode_, EntityType_, SideCode_, Details_, ActionCategory_, ActionType_, UserRemarks_, DBTrans_,
                                         StartupRoutines.DB.ExposeDbCnString(1234), StartupRoutines.DB.GetDBName())
    End Sub

    ''' <summary>
    ''' Action Category Name Based On The Current Language
    ''' </summary>
    Public Shared Function GetEnumActionCategoryName(ByVal _ActionCategory As EnumActionCategory) As String
        ' The outer Select picks the category and the inner Select picks the text for the current
        ' language. When Lang is neither Arabic nor English, or the category is not one of the
        ' three, control falls out of both Selects to the final Return.
        Select Case _ActionCategory
            Case EnumActionCategory.Add
                ' Lang is read on every call, so a language switch takes effect on the next call
                ' without any reset.
                Select Case SoftexEngine.Softex_Library_Variables_and_Routines.Lang
                    Case SoftexEngine.Languages.Arabic
                        Return "إضافة"
                    Case SoftexEngine.Languages.English
                        Return "Add"
                End Select
            Case EnumActionCategory.Edit
                Select Case SoftexEngine.Softex_Library_Variables_and_Routines.Lang
                    Case SoftexEngine.Languages.Arabic
                        Return "تعديل"
                    Case SoftexEngine.Languages.English
                        Return "Edit"
                End Select
            Case EnumActionCategory.Delete
                Select Case SoftexEngine.Softex_Library_Variables_and_Routines.Lang
                    Case SoftexEngine.Languages.Arabic
                        Return "حذف"
                    Case SoftexEngine.Languages.English
                        Return "Delete"
                End Select
        End Select
        ' Fallback text is the enum's own name, for example "Delete" for 2. A value outside the
        ' enum, such as CType(7, EnumActionCategory), gives "7".
        Return _ActionCategory.ToString
    End Function

#End Region

#Region "Constructor"
    'All Needed Routines For Connection String
    ''' <summary>
    ''' Constructor Override
    ''' </summary>
    Sub New(ByVal _ConStr As String, ByVal _DBName As String)
        ' All connection details are held by SoftexDAO; this class reads them back through ConStr.
        MyBase.New(_ConStr, _DBName)
    End Sub

#End Region

#Region "Enums"

    ''' <summary>
    ''' Category Of The Logged Action
    ''' </summary>
    Public Enum EnumActionCategory
        ''' <summary>
        ''' These values are what the Actioncategory column stores, as plain integers, and
        ''' GetEnumActionCategoryName turns them into display text.
        ''' </summary>
        Add = 0
        Edit = 1
        Delete = 2
    End Enum

    ''' <summary>
    ''' Reason Of The Logged Action, kept in the Actiontype column: a plain delete, or one that
    ''' leaves money unaccounted for (a bank voucher with money in).
    ''' </summary>
    Public Enum EnumActionReason
        ''' <summary>
        ''' Stored as integers in Actiontype, which SaveData takes as a plain Integer, so nothing
        ''' here checks that a value belongs to this enum.
        ''' </summary>
        Delete = 0
        unClear = 1
    End Enum

    ''' <summary>
    ''' Columns Enum: To Be Used As Cols And Filters Items Based On Needs
    ''' </summary>
    Public Enum EnumColumns
        ''' <summary>
        ''' Every member up to Userremarks maps to a column of the same name through GetColumnName;
        ''' the order here does not need to match the table's column order, because columns are
        ''' always named in the SQL text.
        ''' </summary>
        Serial
        Scode
        Servernow
        Entitytype
        Sidecode
        Details
        Actioncategory
        Actiontype
        Userremarks

        ''' <summary>
        ''' Maps to an empty name. In Getfilters a filter with this column writes no column text, so
        ''' its operation and value stand alone in the where clause.
        ''' </summary>
        NoColumnName
    End Enum

    ''' <summary>
    '''  The Result Of Calling Delete An Object, Based On Service Requirements
    ''' </summary>
    Public Enum EnumDeleteMCUsersLog
        ''' <summary>
        ''' DeleteItem returns Error_ only when it runs on its own connection; inside a caller's
        ''' transaction it throws instead.
        ''' </summary>
        [Error_]
        Success
    End Enum

#End Region

#Region "Classes"

    ''' <summary>
    ''' The Data Obj Represents The Table Columns
    ''' </summary>
    Public Class MCUsersLogInfo
        ''' <summary>
        ''' One field per table column. LoadItem and GetListDataObj leave a field at its default
        ''' when the column is DBNull or, in GetListDataObj, not selected.
        ''' </summary>
        Public Serial As Integer
        Public Scode As Integer
        Public Servernow As Date
        Public Entitytype As Integer
        Public Sidecode As Integer
        ''' <summary>
        ''' Strings start as empty text rather than Nothing, so a DBNull Details or Userremarks
        ''' column reads back as "".
        ''' </summary>
        Public Details As String = ""
        Public Actioncategory As Integer
        Public Actiontype As Integer
        Public Userremarks As String = ""
    End Class

    ''' <summary>
    ''' Each Filter For (Where Query) Compines The Needed Data For Filteration
    ''' </summary>
    Public Class Criteria

        ''' <summary>
        ''' New on an enum gives its zero value, so a Criteria made with the parameterless
        ''' constructor filters on Serial until ColName is set.
        ''' </summary>
        Public ColName As New EnumColumns

        ''' <summary>
        ''' Based On Data Type, The Applied Filteration Query Differs
        ''' </summary>
        Public DataType As New EnumDataType

        ''' <summary>
        ''' Based On Column Name And Using This Information, We Build @ColName
        ''' </summary>
        Public KeyValue As New Object

        Public Operation As New EnumOperation
        Public ConditionType As New EnumCondition_And_Or
        Public Position As New EnumConditionPosition
        ''' <summary>
        ''' Read only for Contains operations on Txt filters, where Getfilters passes it to
        ''' GetSearchQuery to join the search words with And or Or.
        ''' </summary>
        Public ContainsType As EnumCondition_And_Or

        ''' <summary>
        ''' Leaves every field at its default so callers can fill the public fields one by one.
        ''' </summary>
        Public Sub New()

        End Sub
        ''' <summary>
        ''' The optional arguments default to an And join with no brackets, which suits a plain list
        ''' of conditions added after the fixed "Serial&lt;&gt;0" clause.
        ''' </summary>
        Public Sub New(ByVal Column As EnumColumns, ByVal DataType_ As EnumDataType, ByVal Value As Object, ByVal Operation_ As EnumOperation,
                       Optional ByVal CondType As EnumCondition_And_Or = EnumCondition_And_Or.And_, Optional ByVal ConditionPosition As EnumConditionPosition = EnumConditionPosition.NoBrackets,
                       Optional ByVal ContainsSearchType As EnumCondition_And_Or = EnumCondition_And_Or.And_)
            ColName = Column
            Me.DataType = DataType_
            KeyValue = Value
            Me.Operation = Operation_
            Me.ConditionType = CondType
            Me.Position = ConditionPosition
            Me.ContainsType = ContainsSearchType
        End Sub

    End Class

    ''' <summary>
    ''' Column Used As Sort Column
    ''' </summary>
    Public Class SortColumn
        ''' <summary>
        ''' Defaults to the zero enum value, Serial, but the constructor below always sets it.
        ''' </summary>
        Public Column As New EnumColumns
        ''' <summary>
        ''' Default Is Ascending Order
        ''' </summary>
        Public IsDesc As Boolean = False
        ''' <summary>
        ''' IsDescending adds " desc" after this column in GetSortQuery; each SortColumn carries its
        ''' own direction.
        ''' </summary>
        Public Sub New(ByVal Col As EnumColumns, Optional ByVal IsDescending As Boolean = False)
            Column = Col
            IsDesc = IsDescending
        End Sub
    End Class

#End Region

#Region "DAO Functions"

#Region "IUD Operations"

#Region "View Operations"
    ''' <summary>
    ''' Get Intended Table Information As Data Object
    ''' </summary>
    Public Function LoadItem(ByVal Serial As Integer, Optional ByVal UpdateInternalObj As Boolean = True) As MCUsersLogInfo
        ' A fresh object is built on each call, so a caller holding an earlier result is not
        ' affected when the cache is replaced.
        Dim ItmInfo As New MCUsersLogInfo

        ' This method always uses its own connection and takes no transaction, so it cannot see
        ' uncommitted rows written under another connection's transaction.
        Using ConObj As New SqlConnection(ConStr)
            ' Serial is passed as a parameter, and the table's columns are read back by name, so
            ' the order of columns returned by "select *" does not matter.
            Using CMD As New SqlCommand("select * from [MCUsersLogs] where [" + GetColumnName(EnumColumns.Serial) + "]=@Serial", ConObj)
                CMD.Parameters.AddWithValue("@Serial", Serial)
                Try
                    'Builing The Data Object
                    ConObj.Open()
                    Dim DR As SqlDataReader = CMD.ExecuteReader
                    ' When no row matches, Read is False and the object keeps Serial 0 and all
                    ' default fields; it is still returned and, with UpdateInternalObj, cached.
                    If DR.Read Then
                        ' Serial comes from the argument rather than from the reader, since the
                        ' where clause already fixed it.
                        ItmInfo.Serial = Serial
                        ' Each column is checked for DBNull before assignment, because assigning
                        ' DBNull to an Integer, Date or String field would fail; a null column
                        ' leaves the field's default.
                        If Not IsDBNull(DR.Item(GetColumnName(EnumColumns.Scode))) Then ItmInfo.Scode = DR.Item(GetColumnName(EnumColumns.Scode))
                        If Not IsDBNull(DR.Item(GetColumnName(EnumColumns.Servernow))) Then ItmInfo.Servernow = DR.Item(GetColumnName(EnumColumns.Servernow))
                        If Not IsDBNull(DR.Item(GetColumnName(EnumColumns.Entitytype))) Then ItmInfo.Entitytype = DR.Item(GetColumnName(EnumColumns.Entitytype))
                        If Not IsDBNull(DR.Item(GetColumnName(EnumColumns.Sidecode))) Then ItmInfo.Sidecode = DR.Item(GetColumnName(EnumColumns.Sidecode))
                        If Not IsDBNull(DR.Item(GetColumnName(EnumColumns.Details))) Then ItmInfo.Details = DR.Item(GetColumnName(EnumColumns.Details))
                        If Not IsDBNull(DR.Item(GetColumnName(EnumColumns.Actioncategory))) Then ItmInfo.Actioncategory = DR.Item(GetColumnName(EnumColumns.Actioncategory))
                        If Not IsDBNull(DR.Item(GetColumnName(EnumColumns.Actiontype))) Then ItmInfo.Actiontype = DR.Item(GetColumnName(EnumColumns.Actiontype))
                        If Not IsDBNull(DR.Item(GetColumnName(EnumColumns.Userremarks))) Then ItmInfo.Userremarks = DR.Item(GetColumnName(EnumColumns.Userremarks))
                    End If
                    ' The reader is closed before the connection; on an exception these lines are
                    ' skipped and the Using blocks release the connection instead.
                    DR.Close()
                    DR = Nothing
                    ConObj.Close()
                Catch ex As Exception
                    ' On any failure the method returns Nothing rather than a partly filled
                    ' object.
                    LogError(ex, " :: MCUsersLogs.LoadItem")
                    ItmInfo = Nothing
                End Try
            End Using
        End Using

        ' With the default UpdateInternalObj True, a failed load caches Nothing and a missing row
        ' caches an object with Serial 0, replacing any earlier cached row.
        If UpdateInternalObj Then DataObj = ItmInfo
        Return ItmInfo
    End Function

#End Region

#Region "IUD"
    ''' <summary>
    ''' Save Operation : Insert / Update Based On Serial Value
    ''' </summary>
    ''' <param name="Serial">0 For Insert, Row Identifer For Update</param>
    Public Function SaveData(ByVal Serial As Integer, ByVal Scode As Integer, ByVal Entitytype As Integer, ByVal Sidecode As Integer, ByVal Details As String, _
                             ByVal Actioncategory As Integer, ByVal Actiontype As Integer, ByVal Userremarks As String, Optional ByRef DBTrans As SqlTransaction = Nothing) As SaveResult
        ' Filled once by Rslt.Finish on exactly one path: success, duplicate key, or error.
        Dim Rslt As New SaveResult
        Dim ConObj As SqlConnection = Nothing
        ' InTrans records whether the caller owns the connection; every open, close and dispose
        ' below is skipped when it does.
        Dim InTrans As Boolean = False

        ' With no transaction a new connection is created; otherwise the transaction's own
        ' connection is reused, which the caller must have opened already.
        If IsNothing(DBTrans) Then
            ConObj = New SqlConnection(ConStr)
        Else
            ' Commands on a connection with an active transaction must carry that transaction,
            ' which is why CMD.Transaction is set further down.
            ConObj = DBTrans.Connection
            InTrans = True
        End If

        Dim SQlInsertUpdate As New StringBuilder

        'Building The Query
        If Serial = 0 Then
            ' Insert path for Serial 0. Servernow and Serial are not listed, so SaveData never
            ' writes Servernow. @@identity is captured into the @newcode output parameter in the
            ' same batch.
            SQlInsertUpdate.Append("Insert Into MCUsersLogs ([").Append(GetColumnName(EnumColumns.Scode)).Append("],[").Append(GetColumnName(EnumColumns.Entitytype)).Append("],[").Append(GetColumnName(EnumColumns.Sidecode)).Append("],[").Append(GetColumnName(EnumColumns.Details)).Append("],[").Append(GetColumnName(EnumColumns.Actioncategory)).Append("],[").Append(GetColumnName(EnumColumns.Actiontype)).Append("],[").Append(GetColumnName(EnumColumns.Userremarks)).Append("]) Values (@Scode,@Entitytype,@Sidecode,@Details,@Actioncategory,@Actiontype,@Userremarks) set @newcode=@@identity")
        Else
            ' Update path for any non-zero Serial: every column except Serial and Servernow is
            ' overwritten. A Serial with no row updates nothing and still reports Success.
            SQlInsertUpdate.Append("UPDATE MCUsersLogs SET [").Append(GetColumnName(EnumColumns.Scode)).Append("]= @Scode,[").Append(GetColumnName(EnumColumns.Entitytype)).Append("]= @Entitytype,[").Append(GetColumnName(EnumColumns.Sidecode)).Append("]= @Sidecode,[").Append(GetColumnName(EnumColumns.Details)).Append("]= @Details,[").Append(GetColumnName(EnumColumns.Actioncategory)).Append("]= @Actioncategory,[").Append(GetColumnName(EnumColumns.Actiontype)).Append("]= @Actiontype,[").Append(GetColumnName(EnumColumns.Userremarks)).Append("]= @Userremarks where Serial=@Serial")
        End If

        'Adding Parameters & Values
        Using CMD As New SqlCommand(SQlInsertUpdate.ToString, ConObj)
            ' The query text has already been copied into the command, so the builder is no longer
            ' needed.
            SQlInsertUpdate = Nothing
            CMD.CommandType = CommandType.Text
            With CMD.Parameters
                ' Both commands share one parameter set: @Serial is unused by the insert text and
                ' @newcode is unused by the update text, but each is declared anyway.
                .AddWithValue("@" + GetColumnName(EnumColumns.Serial), Serial)
                .AddWithValue("@" + GetColumnName(EnumColumns.Scode), Scode)
                .AddWithValue("@" + GetColumnName(EnumColumns.Entitytype), Entitytype)
                .AddWithValue("@" + GetColumnName(EnumColumns.Sidecode), Sidecode)
                .AddWithValue("@" + GetColumnName(EnumColumns.Details), Details)
                .AddWithValue("@" + GetColumnName(EnumColumns.Actioncategory), Actioncategory)
                .AddWithValue("@" + GetColumnName(EnumColumns.Actiontype), Actiontype)
                .AddWithValue("@" + GetColumnName(EnumColumns.Userremarks), Userremarks)
                ' Output parameter the insert batch writes; after an update it stays unset and is
                ' never read.
                .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output
            End With


            'Executing The Query
            If InTrans Then
                ' Joining the caller's transaction here is required; a command without it on that
                ' connection would be rejected by SqlClient.
                CMD.Transaction = DBTrans
            End If
            Try
                ' Only an own connection is opened here; a caller's connection is expected to be
                ' open already.
                If Not InTrans Then ConObj.Open()
                CMD.ExecuteNonQuery()

                ' For an insert the new identity replaces the 0 argument, so the result carries
                ' the new row's Serial; for example inserting into a table whose last identity was
                ' 41 gives Serial 42.
                If Serial = 0 Then Serial = CMD.Parameters("@newcode").Value
                If Not InTrans Then ConObj.Close()

                ' Success always carries the row's Serial and an empty message.
                Rslt.Finish(Serial, SoftexDAO.Result.Success, "")

            Catch SqlEx As SqlException
                LogError(SqlEx, " ::MCUsersLogs.SaveData")
                ' SQL Server error 2601 is a duplicate key in a unique index; it is reported as
                ' SavedBefore with Serial 0, and every other SqlException as Error_.
                If SqlEx.Number = 2601 Then
                    Rslt.Finish(0, SoftexDAO.Result.SavedBefore, "")
                Else
                    Rslt.Finish(0, SoftexDAO.Result.Error_, "")
                End If
            Catch ex As Exception
                LogError(ex, " ::MCUsersLogs.SaveData")
                Rslt.Finish(0, SoftexDAO.Result.Error_, "")
            Finally
                ' Disposing closes the own connection on every path, including failures. A
                ' caller's connection is left open so its transaction can continue.
                If Not InTrans Then
                    ConObj.Dispose()
                End If
            End Try
        End Using
        Return Rslt
    End Function

    ''' <summary>
    ''' Delete Operation : Remove Table Record Based On Identifer
    ''' </summary>
    Public Function DeleteItem(ByVal Serial As Integer, Optional ByRef DBTrans As SqlTransaction = Nothing) As EnumDeleteMCUsersLog
        ' Uses the same connection choice as SaveData: its own connection when DBTrans is Nothing,
        ' the transaction's connection otherwise.
        Dim ConObj As SqlConnection = Nothing
        Dim InTrans As Boolean = False
        Dim Rslt As EnumDeleteMCUsersLog

        ' DBTrans is ByRef only for signature symmetry; this method never assigns it.
        If IsNothing(DBTrans) Then
            ConObj = New SqlConnection(ConStr)
        Else
            ConObj = DBTrans.Connection
            InTrans = True
        End If

        ' Deleting a Serial that does not exist affects no rows and still returns Success.
        Using CMD As New SqlCommand("DELETE FROM MCUsersLogs WHERE Serial=@Serial", ConObj)
            CMD.CommandType = CommandType.Text
            With CMD.Parameters
                .AddWithValue("@Serial", Serial)
            End With

            Try
                ' In a transaction the command is attached to it and the already open connection
                ' is used as is.
                If InTrans Then
                    CMD.Transaction = DBTrans
                Else
                    ConObj.Open()
                End If
                CMD.ExecuteNonQuery()

                If Not InTrans Then ConObj.Close()
                ' Success is set only after ExecuteNonQuery returns without an exception.
                Rslt = EnumDeleteMCUsersLog.Success
            Catch ex As Exception
                LogError(ex, " ::MCUsersLogs.DeleteItem")
                ' Inside a transaction the failure is raised as a new, message-less Exception
                ' after logging, so callers such as DeleteSomeItems and UpdateDataTable can roll
                ' back. Outside one, Error_ is returned instead.
                If InTrans Then Throw New Exception
                Rslt = EnumDeleteMCUsersLog.Error_
            Finally
                If Not InTrans Then
                    ConObj.Dispose()
                End If
            End Try
        End Using

        Return Rslt
    End Function

    ''' <summary>
    ''' Delete Operation : Remove Table Records Based On List Of Identifers
    ''' </summary>
    Public Function DeleteSomeItems(ByVal Serials As List(Of Integer), Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean
        ' True only if every Serial in the list was deleted and, when this method owns the
        ' transaction, the commit succeeded.
        Dim Rslt As Boolean = False
        Dim ConObj As SqlConnection = Nothing
        Dim InTrans As Boolean = False

        If IsNothing(DBTrans) Then
            ConObj = New SqlConnection(ConStr)
        Else
            ConObj = DBTrans.Connection
            InTrans = True
        End If

        Try
            ' Without a caller transaction, this method opens its own connection and transaction
            ' so that all deletes succeed or none do.
            If Not InTrans Then
                ConObj.Open()
                ' DBTrans is ByRef, so a caller variable passed in as Nothing holds this transaction
                ' during the call. It is set back to Nothing once committed or rolled back.
                DBTrans = ConObj.BeginTransaction
            End If
            ' An empty list runs no deletes; the own transaction is then committed empty and the
            ' method returns True.
            For Each Serial As Integer In Serials
                ' Inside the transaction DeleteItem throws on failure rather than returning
                ' Error_, so the Throw here only covers an unexpected non-Success result; either
                ' way control reaches the Catch below.
                If DeleteItem(Serial, DBTrans) <> EnumDeleteMCUsersLog.Success Then Throw New Exception
            Next
            If Not InTrans Then
                DBTrans.Commit()
                DBTrans = Nothing
                ConObj.Close()
            End If
            ' Reached only after every delete ran and, for an own transaction, after the commit.
            Rslt = True
        Catch ex As Exception
            LogError(ex, " ::MCUsersLogs.DeleteSomeItems")
            Rslt = False
            ' Inside a caller's transaction the error is re-raised as a new, message-less
            ' Exception, leaving the rollback to the caller, who owns the transaction.
            If InTrans Then
                Throw New Exception
            Else
                ' If Open failed, no transaction was started and DBTrans is still Nothing, so the
                ' rollback is skipped; otherwise every delete done so far is undone.
                If Not IsNothing(DBTrans) Then DBTrans.Rollback()
                DBTrans = Nothing
                ConObj.Dispose()
            End If
        End Try

        Return Rslt
    End Function

    ''' <summary>
    ''' Delete Operation : Remove Table Records Based On List Of Filters
    ''' </summary>
    Public Function DeleteSomeItems(ByVal Filters As List(Of Criteria), Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean
        ' Serials are looked up first and then deleted one by one, so the delete uses the same
        ' filter logic as searches.
        Dim Rslt As Boolean = False
        Dim SearchCols As New List(Of EnumColumns)
        ' Only Serial is selected, which is all the delete needs.
        SearchCols.Add(EnumColumns.Serial)
        Dim SerialList As New List(Of Integer)
        ' The select runs in DBTrans when one is given. With DBTrans Nothing, it runs on its own
        ' connection and the deletes then run in a separate transaction opened by the list
        ' overload.
        Dim Ds As DataSet = GetDataTable(SearchCols, Filters, , , , , , DBTrans)
        ' GetDataTable returns a DataSet with no tables when its query failed outside a
        ' transaction, so this is the failure case; a query matching nothing still gives one empty
        ' table.
        If Ds.Tables.Count = 0 Then Return False
        ' No matching rows gives an empty list, which the list overload treats as success.
        For Each DR As DataRow In Ds.Tables(0).Rows
            SerialList.Add(DR.Item(GetColumnName(EnumColumns.Serial)))
        Next
        ' The same DBTrans variable is passed on, so inside a caller's transaction a failed delete
        ' throws from the list overload up through this method.
        If DeleteSomeItems(SerialList, DBTrans) Then Rslt = True
        Return Rslt
    End Function
#End Region

#Region "Search"
    ''' <summary>
    ''' Search Operation : Retrive DataTable From DB Server Based On Selected Cols And Based On Filters And Other Used Options
    ''' </summary>
    ''' <param name="Cols">List Of Intended Columns</param>
    ''' <param name="Filters">List Of Filters</param>
    ''' <param name="SortColumns">List Of Sort Columns</param>
    ''' <param name="GroupBy">List Of Group By Columns</param>
    Public Function GetDataTable(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), Optional ByVal RowNumber As RangeInfo = Nothing,
                                 Optional ByVal ResultsCount As Integer = 0, Optional ByVal SortColumns As List(Of SortColumn) = Nothing,
                                 Optional ByVal RandomResults As Boolean = False, Optional ByVal GroupBy As List(Of EnumColumns) = Nothing,
                                 Optional ByRef DBTrans As SqlTransaction = Nothing) As DataSet
        ' The whole query, including any second statement for the row count, is built as text
        ' here; filter values go to PList as parameters.
        Dim SearchStr As New StringBuilder
        Dim PList As New List(Of SqlParameter)
        ' Row numbering switches the query to a common table expression named tbl, which is then
        ' paged and counted.
        Dim WithRowNumber As Boolean = False

        'Check Row Number Calculation
        If Not IsNothing(RowNumber) AndAlso RowNumber.Enable Then WithRowNumber = True

        ' Sample without row numbers, for Cols [Serial, Scode], ResultsCount 10 and one Int
        ' filter: "select  top 10 Serial,Scode From [MCUsersLogs] where Serial<>0  and Scode…5".
        With SearchStr
            'Fill Needed Columns Names
            If WithRowNumber Then
                ' The inner select inside tbl takes no top; the outer select applies ResultsCount
                ' instead.
                .Append("with tbl as (select ")
            Else
                .Append("select ")
                ' top limits rows before any paging; a ResultsCount of 0 or less adds no limit.
                If ResultsCount > 0 Then .Append(" top ").Append(ResultsCount).Append(" ")
            End If
            ' Each column gets a trailing comma. In the row-number branch that comma separates the
            ' last column from Row_number; otherwise it is removed below.
            For Each Col As EnumColumns In Cols
                .Append(GetColumnName(Col)).Append(",")
            Next

            ' Row_number() needs its own order by; the sort columns are reused here so page
            ' numbers follow the requested sort.
            If WithRowNumber Then
                'RowNumber Calculation
                .Append("Row_number() over ( order by ")
                Dim IsOrdered As Boolean = True
                If Not IsNothing(SortColumns) Then
                    If SortColumns.Count > 0 Then
                        ' GetSortQuery returns text starting with " order by ", which is cut off
                        ' because the over clause already writes "order by". For Servernow
                        ' descending it passes on "[Servernow] desc". RandomResults adds
                        ' ",newid()" here only when sort columns exist.
                        .Append(GetSortQuery(SortColumns, RandomResults).Substring(" order by ".Length))
                    Else
                        IsOrdered = False
                    End If
                Else
                    IsOrdered = False
                End If

                ' With no sort columns the row number orders by serial. EnumColumns contains Serial,
                ' so the fallback to Cols(0) is reached only when a group by leaves serial out.
                If Not IsOrdered Then
                    Dim CLNames As String() = System.Enum.GetNames(GetType(EnumColumns))
                    For K As Integer = 0 To CLNames.Length - 1
                        If CLNames(K).ToLower = "serial" AndAlso (IsNothing(GroupBy) OrElse GroupBy.Count = 0 OrElse GroupBy.Contains(EnumColumns.Serial)) Then
                            .Append("serial")
                            IsOrdered = True
                            Exit For
                        End If
                    Next
                    ' Last fallback: order by the first selected column, so Cols must hold at
                    ' least one column.
                    If Not IsOrdered Then .Append(GetColumnName(Cols(0)))
                End If
                ' The column is named RowNumber so the outer select can page on it and order by
                ' it.
                .Append(") as 'RowNumber'")
            Else
                'Remove Last , From Query
                .Remove(.Length - 1, 1)
            End If

            'Check Filters
            .Append(" From [MCUsersLogs] where ").Append(GetColumnName(EnumColumns.Serial)).Append("<>0 ")
            ' The fixed "Serial<>0" clause lets every filter start with its own " and " or " or ",
            ' including the first one.
            .Append(Getfilters(Filters, PList))

            'GroupBy Handling
            If Not IsNothing(GroupBy) AndAlso GroupBy.Count > 0 Then
                ' SQL Server rejects the query unless every selected column is either grouped or
                ' aggregated, so Cols and GroupBy have to agree.
                .Append(" Group by ")
                For Each Col As EnumColumns In GroupBy
                    .Append(GetColumnName(Col)).Append(",")
                Next
                .Remove(.Length - 1, 1)
            End If

            'Sort Handling
            If Not WithRowNumber Then
                ' Without row numbers the order by comes last, after any group by; with no sort
                ' columns and no RandomResults nothing is added.
                .Append(GetSortQuery(SortColumns, RandomResults))
            Else
                'Select TOP Needed Columns In Selected Range
                .Append(")select ")
                ' TmpStr captures the CTE plus ")select " so the same CTE can be repeated before
                ' the count statement below.
                Dim TmpStr As String = .ToString
                ' In the paged form top is applied to the outer select, after row numbers are
                ' assigned.
                If ResultsCount > 0 Then .Append(" top ").Append(ResultsCount)
                .Append(" * from tbl")
                ' Example: FromValue 11 and ToValue 20 return rows numbered 11 to 20 of the full
                ' sorted result; the bounds are converted with CInt and written as literals.
                If RowNumber.Enable Then .Append(" where RowNumber between ").Append(CInt(RowNumber.FromValue)).Append(" and ").Append(CInt(RowNumber.ToValue))
                .Append(" order by RowNumber")
                ' A second statement repeats the CTE and returns "RowsCount", the number of rows
                ' before paging, so paged calls get two tables: rows first, then the count.
                .Append(";").Append(TmpStr).Append(" count(*) as RowsCount from tbl")
                TmpStr = Nothing
            End If
        End With

        ' The DataSet name is fixed; its tables are renamed after filling.
        Dim MyDs As New DataSet("D")

        Dim ConObj As SqlConnection = Nothing
        ' Reads inside a caller's transaction reuse its connection so uncommitted changes made in
        ' that transaction are visible.
        If IsNothing(DBTrans) Then
            ConObj = New SqlConnection(ConStr)
        Else
            ConObj = DBTrans.Connection
        End If

        ' The builder is dropped once its text is in the command.
        Using CMD As New SqlCommand(SearchStr.ToString, ConObj)
            SearchStr = Nothing

            ' Filter parameters collected by Getfilters are moved onto the command; PList itself
            ' is not used again.
            If PList.Count > 0 Then
                For Each P As SqlParameter In PList
                    CMD.Parameters.Add(P)
                Next
                PList.Clear()
            End If
            PList = Nothing
            ' A command on a connection with an active transaction must be attached to it, or
            ' SqlClient refuses to run it.
            If Not IsNothing(DBTrans) Then CMD.Transaction = DBTrans
            Using Da As New SqlDataAdapter(CMD)
                Try
                    ' SqlDataAdapter.Fill opens a closed connection and closes it again
                    ' afterwards, so the own connection needs no explicit Open here, and the
                    ' caller's open connection stays open.
                    Da.Fill(MyDs)
                    ' Tables are renamed "d0", "d1" in result order, so a paged call gives the
                    ' page in d0 and the count in d1.
                    For K = 0 To MyDs.Tables.Count - 1
                        MyDs.Tables(K).TableName = "d" & K
                    Next
                Catch ex As Exception
                    ' Outside a transaction the error is only logged, and the DataSet is returned
                    ' with however many tables were filled, usually none.
                    LogError(ex, " ::MCUsersLogs.GetDataTable")
                    ' Inside a transaction the failure is re-raised with the full exception text
                    ' so the caller can roll back.
                    If Not IsNothing(DBTrans) Then Throw New Exception(ex.ToString)
                End Try
            End Using
        End Using

        ' Callers that read Tables(0) without checking the table count get an exception after a
        ' failed query outside a transaction; GetListDataObj catches it.
        Return MyDs
    End Function

#End Region

#Region "Update"
    ''' <summary>
    ''' Update Operation : Update DB From A DataTable Applied Changes
    ''' </summary>
    ''' <param name="Tablex">DataTable To Be Updated</param>
    ''' <param name="Columns">Selected Columns That Have Values ,Each Row Has Row-State (Added , Deleted , Modified)</param>
    ''' <param name="PrimaryColumn">Identifer Column Used For Updating Items (Deleted Items Go By Serial)</param>
    ''' <param name="DBTrans">If Transaction Obj Not Null This Call Is Nested In Other Transaction Context</param>
    Public Function UpdateDataTable(ByRef Tablex As DataTable, ByVal Columns As List(Of EnumColumns), ByVal PrimaryColumn As EnumColumns, Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean
        ' Three pieces are built in one pass over Columns: the insert column list, the matching
        ' parameter names, and the update set list.
        Dim InsertCmdStr As New StringBuilder("Insert Into MCUsersLogs (")
        Dim UpdateCmdStr As New StringBuilder("Update MCUsersLogs set ")
        Dim ColsNames As New StringBuilder

        ' Example for Columns [Scode, Details] and PrimaryColumn Serial: insert "Insert Into
        ' MCUsersLogs ([Scode],[Details]) values (@Scode,@Details); set @newcode=@@identity" and
        ' update "Update MCUsersLogs set Scode=@Scode,Details=@Details where Serial=@Serial".
        For Each Col As EnumColumns In Columns
            InsertCmdStr.Append("[").Append(GetColumnName(Col)).Append("]").Append(",")

            ' The comma goes before each name except the first, so no trailing comma needs
            ' removing from this list.
            If ColsNames.Length <> 0 Then ColsNames.Append(",")
            ColsNames.Append("@").Append(GetColumnName(Col))

            ' Each column becomes "Name=@Name", with parameter names matching the ones used in the
            ' insert text.
            UpdateCmdStr.Append(GetColumnName(Col)).Append("=@").Append(GetColumnName(Col)).Append(",")
        Next

        ' Drops the trailing comma from the insert column list.
        InsertCmdStr.Remove(InsertCmdStr.Length - 1, 1)
        ' The new identity comes back through @newcode and is written into the row below.
        InsertCmdStr.Append(") values (").Append(ColsNames.ToString).Append("); set @newcode=@@identity")
        ColsNames = Nothing

        ' Drops the trailing comma from the set list.
        UpdateCmdStr.Remove(UpdateCmdStr.Length - 1, 1)
        ' Modified rows are matched on PrimaryColumn, while deleted rows are always matched on
        ' Serial through DeleteItem.
        UpdateCmdStr.Append(" where ").Append(GetColumnName(PrimaryColumn)).Append("=@").Append(GetColumnName(PrimaryColumn))

        Dim ConObj As SqlConnection = Nothing
        Dim InTrans As Boolean = False

        ' Connection choice follows the other write methods: its own connection and transaction
        ' when DBTrans is Nothing, the caller's otherwise.
        If IsNothing(DBTrans) Then
            ConObj = New SqlConnection(ConStr)
        Else
            ConObj = DBTrans.Connection
            InTrans = True
        End If

        ' One command object is reused for all rows; its text and parameters are replaced per row.
        Using CMD As New SqlCommand("", ConObj)
            Try
                ' Without a caller transaction, this method opens one so that all row changes
                ' commit together or not at all.
                If Not InTrans Then
                    ConObj.Open()
                    DBTrans = ConObj.BeginTransaction
                End If

                ' Both own and caller transactions are attached, since the connection has a
                ' transaction active in either case.
                CMD.Transaction = DBTrans

                ' Rows are processed in table order; Unchanged and Detached rows match no case and
                ' are skipped.
                For Each ROW As DataRow In Tablex.Rows
                    Select Case ROW.RowState
                        ' Added rows use the insert text and Modified rows the update text, with
                        ' the same column parameters taken from each row's current values.
                        Case DataRowState.Added, DataRowState.Modified
                            If ROW.RowState = DataRowState.Added Then
                                CMD.CommandText = InsertCmdStr.ToString
                            Else
                                CMD.CommandText = UpdateCmdStr.ToString
                            End If
                            With CMD.Parameters
                                ' Parameters from the previous row are cleared so each row sends
                                ' only its own values.
                                .Clear()
                                For Each Col As EnumColumns In Columns
                                    ' Column values are read by column name, so the DataTable must
                                    ' contain a column with each selected column's name.
                                    .AddWithValue("@" + GetColumnName(Col), ROW.Item(GetColumnName(Col)))
                                Next
                                If ROW.RowState = DataRowState.Added Then
                                    ' Added rows get the output parameter for the new identity.
                                    .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output
                                Else
                                    ' Modified rows also get the primary column's value for the
                                    ' where clause.
                                    .AddWithValue("@" + GetColumnName(PrimaryColumn), ROW.Item(GetColumnName(PrimaryColumn)))
                                End If
                            End With
                            ' A failure here jumps to the Catch, so rows already written stay only
                            ' within the transaction.
                            CMD.ExecuteNonQuery()

                            ' The new identity is written into the row's Serial column. The row
                            ' state is not accepted here, so the row still shows as Added
                            ' afterwards; Tablex is ByRef so the caller sees these values.
                            If ROW.RowState = DataRowState.Added Then
                                ROW.Item(GetColumnName(EnumColumns.Serial)) = CMD.Parameters("@newcode").Value
                            End If
                        ' A deleted DataRow throws when its current values are read, so Serial is
                        ' taken from the Original version.
                        Case DataRowState.Deleted
                            ' DeleteItem runs in the same transaction and throws on failure, which
                            ' sends control to the Catch and rolls back everything.
                            DeleteItem(ROW.Item(GetColumnName(EnumColumns.Serial), DataRowVersion.Original), DBTrans)
                    End Select
                Next
                ' Only the owner commits: an own transaction is committed and cleared here, while
                ' a caller's transaction is left for the caller.
                If Not InTrans Then
                    DBTrans.Commit()
                    DBTrans = Nothing
                    ConObj.Close()
                End If
                ' True means every row was sent and, for an own transaction, committed.
                Return True
            Catch ex As Exception
                LogError(ex, " ::MCUsersLogs.UpdateDataTable")
                ' Inside a caller's transaction the error is re-raised as a new, message-less
                ' Exception for the caller to roll back.
                If InTrans Then
                    Throw New Exception
                Else
                    ' Rollback is skipped if opening failed before the transaction began.
                    If Not IsNothing(DBTrans) Then DBTrans.Rollback()
                    DBTrans = Nothing
                    ConObj.Dispose()
                End If
                Return False
            End Try
        End Using
    End Function
#End Region

#End Region

#Region "ListOfDataObj"

    ''' <summary>
    ''' Search Operation : Retrive List Of Data Object From DB Server Based On Selected Cols And Based On Filters And Other Used Options
    ''' </summary>
    ''' <param name="Cols">List Of Intended Columns</param>
    ''' <param name="Filters">List Of Filters</param>
    ''' <param name="SortColumns">List Of Sort Columns</param>
    ''' <param name="GroupBy">List Of Group By Columns</param>
    Public Function GetListDataObj(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), Optional ByVal RowNumber As RangeInfo = Nothing,
                                 Optional ByVal ResultsCount As Integer = 0, Optional ByVal SortColumns As List(Of SortColumn) = Nothing,
                                 Optional ByVal GroupBy As List(Of EnumColumns) = Nothing) As List(Of MCUsersLogInfo)

        ' The list is built row by row from Tables(0); with row numbering that is the current
        ' page, and the count table is ignored.
        Dim DtList As New List(Of MCUsersLogInfo)
        Try
            ' No transaction and no random order are passed. If the query fails, Tables(0) does
            ' not exist, the access throws, and the Catch returns Nothing.
            For Each DR As DataRow In GetDataTable(Cols, Filters, RowNumber, ResultsCount, SortColumns, , GroupBy).Tables(0).Rows
                Dim DataObject As New MCUsersLogInfo
                ' Only the requested columns are copied; other fields keep their defaults, so a
                ' result built from [Serial, Details] has Scode 0.
                For Each Col As EnumColumns In Cols
                    Select Case Col
                        Case EnumColumns.Serial
                            If Not IsDBNull(DR.Item(GetColumnName(Col))) Then DataObject.Serial = DR.Item(GetColumnName(Col))
                        Case EnumColumns.Scode
                            If Not IsDBNull(DR.Item(GetColumnName(Col))) Then DataObject.Scode = DR.Item(GetColumnName(Col))
                        Case EnumColumns.Servernow
                            If Not IsDBNull(DR.Item(GetColumnName(Col))) Then DataObject.Servernow = DR.Item(GetColumnName(Col))
                        Case EnumColumns.Entitytype
                            If Not IsDBNull(DR.Item(GetColumnName(Col))) Then DataObject.Entitytype = DR.Item(GetColumnName(Col))
                        Case EnumColumns.Sidecode
                            If Not IsDBNull(DR.Item(GetColumnName(Col))) Then DataObject.Sidecode = DR.Item(GetColumnName(Col))
                        Case EnumColumns.Details
                            If Not IsDBNull(DR.Item(GetColumnName(Col))) Then DataObject.Details = DR.Item(GetColumnName(Col))
                        Case EnumColumns.Actioncategory
                            If Not IsDBNull(DR.Item(GetColumnName(Col))) Then DataObject.Actioncategory = DR.Item(GetColumnName(Col))
                        Case EnumColumns.Actiontype
                            If Not IsDBNull(DR.Item(GetColumnName(Col))) Then DataObject.Actiontype = DR.Item(GetColumnName(Col))
                        Case EnumColumns.Userremarks
                            If Not IsDBNull(DR.Item(GetColumnName(Col))) Then DataObject.Userremarks = DR.Item(GetColumnName(Col))
                    End Select
                Next
                ' One object per row, in the order the query returned them.
                DtList.Add(DataObject)
            Next
        Catch ex As Exception
            ' Any failure returns Nothing rather than a partial list.
            LogError(ex, " :: MCUsersLogs.GetListDataObj")
            DtList = Nothing
        End Try

        Return DtList
    End Function
#End Region

#Region "Properties"

    ''' <summary>
    ''' Build A Data Object From Passed Values
    ''' </summary>
    Public Function GetObject(ByVal Serial As Integer, ByVal Scode As Integer, ByVal Servernow As Date, ByVal Entitytype As Integer, ByVal Sidecode As Integer, ByVal Details As String,
                              ByVal Actioncategory As Integer, ByVal Actiontype As Integer, ByVal Userremarks As String) As MCUsersLogInfo
        ' Builds the object in memory only; it neither reads the database nor touches the cached
        ' DataObj.
        Dim ItmInfo As New MCUsersLogInfo
        With ItmInfo
            .Serial = Serial
            .Scode = Scode
            .Servernow = Servernow
            .Entitytype = Entitytype
            .Sidecode = Sidecode
            .Details = Details
            .Actioncategory = Actioncategory
            .Actiontype = Actiontype
            .Userremarks = Userremarks
        End With
        Return ItmInfo
    End Function

    ''' <summary>
    ''' Being the Default property, it can be used as dao(Serial), which reads or writes Scode. Each
    ''' column property below follows the same pattern: the getter reads through the cache, and the
    ''' setter optionally writes one column to the database and then updates the cache.
    ''' </summary>
    Default Public Property Scode(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            ' When DataObj holds this Serial, this getter returns that cached value. Otherwise
            ' LoadItem runs, and then caches the loaded row for later getters on this instance.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Scode
            End If
            Return CheckLoaded(LoadItem(Serial), Serial).Scode
        End Get
        Set(ByVal value As Integer)
            ' With UpdateDB False only the cache changes, which lets callers adjust a loaded row
            ' without touching the database.
            If UpdateDB Then
                Dim UpdateStr As New StringBuilder("Update MCUsersLogs set ")
                Dim ColNameStr As String = GetColumnName(EnumColumns.Scode)
                ' Gives for example "Update MCUsersLogs set [Scode]=@Scode where Serial=7"; the
                ' Serial is written as a number while the new value goes in as a parameter. No
                ' matching row means no change and no error.
                UpdateStr.Append("[").Append(ColNameStr).Append("]=@").Append(ColNameStr).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim ConObj As SqlConnection = Nothing
                Dim InTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    ConObj = New SqlConnection(ConStr)
                Else
                    ConObj = DBTrans.Connection
                    InTrans = True
                End If
                Using CMD As New SqlCommand(UpdateStr.ToString, ConObj)
                    UpdateStr = Nothing
                    ' The parameter is named after the column, matching the "@" name in the text.
                    CMD.Parameters.AddWithValue("@" + ColNameStr, value)
                    Try
                        ' As elsewhere, a caller's transaction is joined on its open connection,
                        ' and an own connection is opened only here.
                        If InTrans Then
                            CMD.Transaction = DBTrans
                        Else
                            ConObj.Open()
                        End If
                        CMD.ExecuteNonQuery()
                        If Not InTrans Then ConObj.Close()
                    Catch ex As Exception
                        ' Inside a transaction the error is wrapped with its message and kept as
                        ' the inner exception, and it is not logged here.
                        If InTrans Then Throw New Exception(ex.Message, ex)
                        ' Outside a transaction the error is logged and then rethrown unchanged,
                        ' and the Finally disposes the own connection.
                        LogError(ex, " ::MCUsersLogs.Scode")
                        Throw
                    Finally
                        If Not InTrans Then
                            ConObj.Dispose()
                        End If
                    End Try
                End Using
            End If
            ' A failed database update above throws, so the cached value is updated only after a
            ' successful one or when UpdateDB is False.
            If UpdateInternalObj Then
                ' The cache takes the value only when it holds this Serial; otherwise it is left
                ' as it is and the next getter loads the row.
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Scode = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Works like Scode for the Servernow column. This setter and UpdateDataTable with Servernow in
    ''' its Columns are the only shown code that writes this column, since SaveData leaves it out.
    ''' </summary>
    Public Property Servernow(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Date
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Servernow
            End If
            Return CheckLoaded(LoadItem(Serial), Serial).Servernow
        End Get
        Set(ByVal value As Date)
            If UpdateDB Then
                Dim UpdateStr As New StringBuilder("Update MCUsersLogs set ")
                Dim ColNameStr As String = GetColumnName(EnumColumns.Servernow)
                UpdateStr.Append("[").Append(ColNameStr).Append("]=@").Append(ColNameStr).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim ConObj As SqlConnection = Nothing
                Dim InTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    ConObj = New SqlConnection(ConStr)
                Else
                    ConObj = DBTrans.Connection
                    InTrans = True
                End If
                Using CMD As New SqlCommand(UpdateStr.ToString, ConObj)
                    UpdateStr = Nothing
                    CMD.Parameters.AddWithValue("@" + ColNameStr, value)
                    Try
                        If InTrans Then
                            CMD.Transaction = DBTrans
                        Else
                            ConObj.Open()
                        End If
                        CMD.ExecuteNonQuery()
                        If Not InTrans Then ConObj.Close()
                    Catch ex As Exception
                        If InTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::MCUsersLogs.Servernow")
                        Throw
                    Finally
                        If Not InTrans Then
                            ConObj.Dispose()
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
    ''' Works like Scode for Entitytype, an Integer column that the shared insert routine fills from
    ''' SystemEnums.EnumEntityType values.
    ''' </summary>
    Public Property Entitytype(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Entitytype
            End If
            Return CheckLoaded(LoadItem(Serial), Serial).Entitytype
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim UpdateStr As New StringBuilder("Update MCUsersLogs set ")
                Dim ColNameStr As String = GetColumnName(EnumColumns.Entitytype)
                UpdateStr.Append("[").Append(ColNameStr).Append("]=@").Append(ColNameStr).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim ConObj As SqlConnection = Nothing
                Dim InTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    ConObj = New SqlConnection(ConStr)
                Else
                    ConObj = DBTrans.Connection
                    InTrans = True
                End If
                Using CMD As New SqlCommand(UpdateStr.ToString, ConObj)
                    UpdateStr = Nothing
                    CMD.Parameters.AddWithValue("@" + ColNameStr, value)
                    Try
                        If InTrans Then
                            CMD.Transaction = DBTrans
                        Else
                            ConObj.Open()
                        End If
                        CMD.ExecuteNonQuery()
                        If Not InTrans Then ConObj.Close()
                    Catch ex As Exception
                        If InTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::MCUsersLogs.Entitytype")
                        Throw
                    Finally
                        If Not InTrans Then
                            ConObj.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Entitytype = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Works like Scode for the Sidecode column.
    ''' </summary>
    Public Property Sidecode(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Sidecode
            End If
            Return CheckLoaded(LoadItem(Serial), Serial).Sidecode
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim UpdateStr As New StringBuilder("Update MCUsersLogs set ")
                Dim ColNameStr As String = GetColumnName(EnumColumns.Sidecode)
                UpdateStr.Append("[").Append(ColNameStr).Append("]=@").Append(ColNameStr).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim ConObj As SqlConnection = Nothing
                Dim InTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    ConObj = New SqlConnection(ConStr)
                Else
                    ConObj = DBTrans.Connection
                    InTrans = True
                End If
                Using CMD As New SqlCommand(UpdateStr.ToString, ConObj)
                    UpdateStr = Nothing
                    CMD.Parameters.AddWithValue("@" + ColNameStr, value)
                    Try
                        If InTrans Then
                            CMD.Transaction = DBTrans
                        Else
                            ConObj.Open()
                        End If
                        CMD.ExecuteNonQuery()
                        If Not InTrans Then ConObj.Close()
                    Catch ex As Exception
                        If InTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::MCUsersLogs.Sidecode")
                        Throw
                    Finally
                        If Not InTrans Then
                            ConObj.Dispose()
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
    ''' Works like Scode for Details; the value is sent as a string parameter, so quotes in the text
    ''' need no escaping.
    ''' </summary>
    Public Property Details(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As String
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Details
            End If
            Return CheckLoaded(LoadItem(Serial), Serial).Details
        End Get
        Set(ByVal value As String)
            If UpdateDB Then
                Dim UpdateStr As New StringBuilder("Update MCUsersLogs set ")
                Dim ColNameStr As String = GetColumnName(EnumColumns.Details)
                UpdateStr.Append("[").Append(ColNameStr).Append("]=@").Append(ColNameStr).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim ConObj As SqlConnection = Nothing
                Dim InTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    ConObj = New SqlConnection(ConStr)
                Else
                    ConObj = DBTrans.Connection
                    InTrans = True
                End If
                Using CMD As New SqlCommand(UpdateStr.ToString, ConObj)
                    UpdateStr = Nothing
                    CMD.Parameters.AddWithValue("@" + ColNameStr, value)
                    Try
                        If InTrans Then
                            CMD.Transaction = DBTrans
                        Else
                            ConObj.Open()
                        End If
                        CMD.ExecuteNonQuery()
                        If Not InTrans Then ConObj.Close()
                    Catch ex As Exception
                        If InTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::MCUsersLogs.Details")
                        Throw
                    Finally
                        If Not InTrans Then
                            ConObj.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Details = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Works like Scode for Actioncategory, whose values come from EnumActionCategory when rows are
    ''' added through the shared routine.
    ''' </summary>
    Public Property Actioncategory(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Actioncategory
            End If
            Return CheckLoaded(LoadItem(Serial), Serial).Actioncategory
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim UpdateStr As New StringBuilder("Update MCUsersLogs set ")
                Dim ColNameStr As String = GetColumnName(EnumColumns.Actioncategory)
                UpdateStr.Append("[").Append(ColNameStr).Append("]=@").Append(ColNameStr).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim ConObj As SqlConnection = Nothing
                Dim InTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    ConObj = New SqlConnection(ConStr)
                Else
                    ConObj = DBTrans.Connection
                    InTrans = True
                End If
                Using CMD As New SqlCommand(UpdateStr.ToString, ConObj)
                    UpdateStr = Nothing
                    CMD.Parameters.AddWithValue("@" + ColNameStr, value)
                    Try
                        If InTrans Then
                            CMD.Transaction = DBTrans
                        Else
                            ConObj.Open()
                        End If
                        CMD.ExecuteNonQuery()
                        If Not InTrans Then ConObj.Close()
                    Catch ex As Exception
                        If InTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::MCUsersLogs.Actioncategory")
                        Throw
                    Finally
                        If Not InTrans Then
                            ConObj.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Actioncategory = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Works like Scode for Actiontype; values from EnumActionReason or any other Integer are
    ''' accepted, since no check is made here.
    ''' </summary>
    Public Property Actiontype(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Actiontype
            End If
            Return CheckLoaded(LoadItem(Serial), Serial).Actiontype
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim UpdateStr As New StringBuilder("Update MCUsersLogs set ")
                Dim ColNameStr As String = GetColumnName(EnumColumns.Actiontype)
                UpdateStr.Append("[").Append(ColNameStr).Append("]=@").Append(ColNameStr).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim ConObj As SqlConnection = Nothing
                Dim InTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    ConObj = New SqlConnection(ConStr)
                Else
                    ConObj = DBTrans.Connection
                    InTrans = True
                End If
                Using CMD As New SqlCommand(UpdateStr.ToString, ConObj)
                    UpdateStr = Nothing
                    CMD.Parameters.AddWithValue("@" + ColNameStr, value)
                    Try
                        If InTrans Then
                            CMD.Transaction = DBTrans
                        Else
                            ConObj.Open()
                        End If
                        CMD.ExecuteNonQuery()
                        If Not InTrans Then ConObj.Close()
                    Catch ex As Exception
                        If InTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::MCUsersLogs.Actiontype")
                        Throw
                    Finally
                        If Not InTrans Then
                            ConObj.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Actiontype = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Works like Scode for Userremarks, the last column property; it follows the same cache rule,
    ''' updating DataObj only when it holds this Serial.
    ''' </summary>
    Public Property Userremarks(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As String
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Userremarks
            End If
            Return CheckLoaded(LoadItem(Serial), Serial).Userremarks
        End Get
        Set(ByVal value As String)
            If UpdateDB Then
                Dim UpdateStr As New StringBuilder("Update MCUsersLogs set ")
                Dim ColNameStr As String = GetColumnName(EnumColumns.Userremarks)
                UpdateStr.Append("[").Append(ColNameStr).Append("]=@").Append(ColNameStr).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim ConObj As SqlConnection = Nothing
                Dim InTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    ConObj = New SqlConnection(ConStr)
                Else
                    ConObj = DBTrans.Connection
                    InTrans = True
                End If
                Using CMD As New SqlCommand(UpdateStr.ToString, ConObj)
                    UpdateStr = Nothing
                    CMD.Parameters.AddWithValue("@" + ColNameStr, value)
                    Try
                        If InTrans Then
                            CMD.Transaction = DBTrans
                        Else
                            ConObj.Open()
                        End If
                        CMD.ExecuteNonQuery()
                        If Not InTrans Then ConObj.Close()
                    Catch ex As Exception
                        If InTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::MCUsersLogs.Userremarks")
                        Throw
                    Finally
                        If Not InTrans Then
                            ConObj.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Userremarks = value
            End If
        End Set
    End Property

#End Region

#End Region

#Region "Other Functions"

    ''' <summary>
    ''' Reterive Column Name As String From Enum
    ''' </summary>
    ''' <param name="Col">Enum Column</param>
    Public Function GetColumnName(ByVal Col As EnumColumns) As String
        ' Every SQL statement in this class gets its column names from here, so renaming a table
        ' column means changing only its string here.
        Select Case Col
            Case EnumColumns.Serial
                Return "Serial"
            Case EnumColumns.Scode
                Return "Scode"
            Case EnumColumns.Servernow
                Return "Servernow"
            Case EnumColumns.Entitytype
                Return "Entitytype"
            Case EnumColumns.Sidecode
                Return "Sidecode"
            Case EnumColumns.Details
                Return "Details"
            Case EnumColumns.Actioncategory
                Return "Actioncategory"
            Case EnumColumns.Actiontype
                Return "Actiontype"
            Case EnumColumns.Userremarks
                Return "Userremarks"
            ' The empty name lets a Criteria carry no column, as Getfilters uses it.
            Case EnumColumns.NoColumnName
                Return ""
            ' Reached only for values outside the enum, which come back as their number text.
            Case Else
                Return Col.ToString
        End Select
    End Function

    ''' <summary>
    ''' Using SortColumns , Builds Sort String
    ''' </summary>
    Private Function GetSortQuery(ByVal SortCols As List(Of SortColumn), Optional ByVal RandomResults As Boolean = False) As String
        ' Returns an empty string when there is nothing to sort, so callers can append the result
        ' without checks.
        Dim SortPart As New StringBuilder
        With SortPart
            ' Example: [Servernow descending, Scode] gives " order by [Servernow] desc,[Scode]".
            If Not IsNothing(SortCols) AndAlso SortCols.Count > 0 Then
                .Append(" order by ")
                For Each SortCol As SortColumn In SortCols
                    ' IIf evaluates both texts but only picks one; the trailing comma is removed
                    ' after the loop.
                    .Append("[").Append(GetColumnName(SortCol.Column)).Append("]").Append(IIf(SortCol.IsDesc, " desc", "")).Append(",")
                Next
                .Remove(.Length - 1, 1)
            End If

            ' newid() gives a new random value per row, so sorting by it shuffles the results;
            ' with sort columns it only breaks ties among equal rows.
            If RandomResults Then
                If SortPart.Length > 0 Then
                    .Append(",").Append("newid()")
                Else
                    ' Without sort columns the random order is the whole order by clause.
                    .Append(" order by newid() ")
                End If
            End If

        End With
        Return SortPart.ToString
    End Function

    ''' <summary>
    ''' Using Filters , Builds The Where Expression With Passed Input Parameters As ByRef
    ''' </summary>
    Private Function Getfilters(ByVal Filters As List(Of Criteria), ByRef PList As List(Of SqlParameter)) As String
        ' Returns "" for Nothing or an empty list, leaving only "Serial<>0" in the where clause.
        Dim SearchFilters As New StringBuilder
        If Not IsNothing(Filters) Then
            With SearchFilters
                ' Each filter is emitted unless it is a range whose RangeInfo is disabled.
                Dim ContainsCriticia As Boolean = True
                For Each Filter As Criteria In Filters
                    ContainsCriticia = True
                    ' A disabled range is skipped entirely, including its join word and any
                    ' brackets set on it, so a bracket placed on such a filter is not written.
                    If Filter.DataType = EnumDataType.RangeValues AndAlso Not IsNothing(Filter.KeyValue) Then
                        ContainsCriticia = CType(Filter.KeyValue, RangeInfo).Enable
                    End If
                    If ContainsCriticia Then
                        ' The join word comes first; Empty_ writes none, which fits a filter that
                        ' follows an open bracket on the previous filter.
                        Select Case Filter.ConditionType
                            Case EnumCondition_And_Or.And_
                                .Append(" and ")
                            Case EnumCondition_And_Or.OR_
                                .Append(" or ")
                            Case EnumCondition_And_Or.Empty_
                                'No Code Needed
                        End Select
                        ' An open bracket goes after the join word, for example " and (".
                        Select Case Filter.Position
                            Case EnumConditionPosition.OpenBracket
                                .Append("(")
                        End Select
                        ' Contains wraps the column and value as GetOperation's text for Contains
                        ' followed by "(column, value)".
                        Select Case Filter.Operation
                            Case EnumOperation.Contains
                                .Append(GetOperation(Filter.Operation)).Append("(")
                            Case Else
                                'No Code Needed
                        End Select
                        ' NoColumnName writes no column text here.
                        Select Case Filter.ColName
                            Case Is <> EnumColumns.NoColumnName
                                .Append(GetColumnName(Filter.ColName))
                        End Select
                        ' For other operations GetOperation's text goes between column and value;
                        ' NO_Operation writes nothing.
                        Select Case Filter.Operation
                            Case EnumOperation.Contains
                                .Append(", ")
                            Case EnumOperation.NO_Operation
                                'No Code Needed
                            Case Else
                                .Append(GetOperation(Filter.Operation))
                        End Select
                        ' How the value is written depends on DataType: text and the default case
                        ' go in as parameters, while integer lists and Int values are written
                        ' straight into the text.
                        Select Case Filter.DataType
                            Case EnumDataType.Txt
                                Select Case Filter.Operation
                                    Case EnumOperation.Contains 'Free Text Search
                                        ' Txt parameters are named by AddFilterParameter and numbered
                                        ' by their place in PList, so two Txt filters on the same
                                        ' column get distinct names.
                                        .Append(AddFilterParameter(GetSearchQuery(Filter.KeyValue.ToString, Filter.ContainsType), PList))
                                    Case Else
                                        .Append(AddFilterParameter(Filter.KeyValue.ToString, PList))
                                End Select
                            ' The list is turned into text by GetSerialsStrFromList and written
                            ' directly into the query.
                            Case EnumDataType.ListOfInteger
                                .Append(GetSerialsStrFromList(Filter.KeyValue))
                            ' CInt makes sure only a whole number is written into the text, for
                            ' example " and Scode" followed by the operation text and "5".
                            Case EnumDataType.Int
                                .Append(CInt(Filter.KeyValue))
                            ' A range adds two parameters joined by " And ", for example
                            ' "@FilterValue0 And @FilterValue1".
                            Case EnumDataType.RangeValues
                                If ContainsCriticia = True Then
                                    Dim RV As RangeInfo = Filter.KeyValue
                                    SearchFilters.Append(AddFilterParameter(RV.FromValue, PList)).Append(" And ").Append(AddFilterParameter(RV.ToValue, PList))
                                    RV = Nothing
                                End If
                            Case EnumDataType.No_DATA
                                'No Code Needed
                            Case Else
                                ' Any other data type goes in as one parameter; a Nothing value is
                                ' sent as DBNull.
                                .Append(AddFilterParameter(Filter.KeyValue, PList))
                        End Select
                        ' Closes the "(" opened for Contains.
                        Select Case Filter.Operation
                            Case EnumOperation.Contains
                                .Append(")")
                            Case Else
                                'No Code Needed
                        End Select
                        ' A close bracket is written last, after the value, so the bracketed group
                        ' ends with this filter.
                        Select Case Filter.Position
                            Case EnumConditionPosition.CloseBracket
                                .Append(")")
                        End Select
                    End If
                Next
            End With
        End If
        ' The text starts with a join word, so it must follow a clause such as "Serial<>0".
        Return SearchFilters.ToString
    End Function

    ''' <summary>
    ''' Adds A Filter Value As A Query Parameter And Returns Its Name
    ''' </summary>
    Private Function AddFilterParameter(ByVal Value As Object, ByRef PList As List(Of SqlParameter)) As String
        ' The name comes from the current list size, so it stays unique within one query. For
        ' example, if PList already holds "@FilterValue0", the next name is "@FilterValue1".
        Dim PName As String = "@FilterValue" & PList.Count
        ' If replaces Nothing with DBNull.Value, because a SqlParameter holding Nothing would not
        ' be sent as SQL NULL.
        PList.Add(New SqlParameter(PName, If(Value, DBNull.Value)))
        Return PName
    End Function

    ''' <summary>
    ''' To Be Used In Free Text Search Option , Used When Tring To Search The Words With AND / OR Option
    ''' </summary>
    ''' <param name="Str">Search String</param>
    ''' <param name="ContainsType">AND / OR</param>
    Private Function GetSearchQuery(ByVal Str As String, Optional ByVal ContainsType As EnumCondition_And_Or = EnumCondition_And_Or.And_) As String
        ' Words are split on spaces, dropping the empty words repeated spaces would give, so "a
        ' b" with two spaces and And_ gives "a And b".
        Dim Texts As String() = Str.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        Dim I As Integer = 0
        Dim SinqCotsFound As Boolean = False
        Dim ResStr As New StringBuilder
        With ResStr
            For I = 0 To Texts.Length - 1
                ' The first word gets no joiner; each later word gets " near " inside a phrase, or
                ' " And " or " Or " outside one.
                If I <> 0 Then
                    If SinqCotsFound Then
                        ' Words inside quotes are joined by " near " unless either neighbour is a
                        ' lone quote character. Example with And_: red "big car" blue gives red
                        ' And "big near car" And blue.
                        If Not (Texts(I - 1) = ChrW(34)) And Not (Texts(I) = ChrW(34)) Then
                            .Append(" near ")
                        End If
                    Else
                        ' Outside a phrase the joiner follows ContainsType; Empty_ writes none, so
                        ' the words run together.
                        Select Case ContainsType
                            Case EnumCondition_And_Or.And_
                                .Append(" And ")
                            Case EnumCondition_And_Or.OR_
                                .Append(" Or ")
                        End Select
                    End If
                End If
                ' An odd number of quote characters in a word opens or closes a phrase, so "big
                ' opens one and car" closes it, while a word with two quotes leaves the state
                ' unchanged.
                If (Texts(I).Length - Texts(I).Replace("""", "").Length) Mod 2 = 1 Then
                    If SinqCotsFound Then
                        SinqCotsFound = False
                    Else
                        SinqCotsFound = True
                    End If
                End If
                ' Words are written unchanged, quotes included, so a phrase keeps its quotes in
                ' the output.
                ResStr.Append(Texts(I))
            Next
        End With
        ' The result is sent as one parameter value in Getfilters, not pasted into the query text.
        Return ResStr.ToString
    End Function

    ''' <summary>
    ''' Remove Noise From Text Sent For Search
    ''' </summary>
    ''' <param name="s">The String To Be Modified</param>
    Public Function StripNoiseWords(ByVal s As String) As String
        ' One case-insensitive pattern matches any listed word as a whole word, together with at
        ' most one space on each side, so a word is removed only when it stands alone, never when
        ' it is part of a longer word.
        Dim noiseWords As String = "\s?\b(?:about|1|after|2|all|also|3|an|4|and|5|" & _
                "another|6|any|7|are|8|as|9|at|0|be|$|because|been|before|being|between|both|but|by|came|can|come|" & _
                "could|did|do|does|each|else|for|from|" & _
                "get|got|has|had|he|have|her|here|him|himself|his|how|if|in|into|is|it|its|just|like|make|many|me|" & _
                "might|more|most|" & _
                "much|must|my|never|no|now|of|on|only|or|other|our|out|over|re|said|same|see|should|since|so|some|" & _
                "still|such|" & _
                "take|than|that|the|their|them|then|there|these|they|this|those|through|to|too|under|up|use|very|" & _
                "want|was|way|we|well|were|" & _
                "what|when|where|which|while|who|will|with|would|you|your|a|b|c|d|e|f|g|h|i|j|k|l|m|n|o|p|q|r|s|t|u|" & _
                "v|w|x|y|z)" & _
                "\b\s?"

        ' Each match becomes one space so the words on either side stay apart.
        Dim replacementString As String = " "
        Dim result As String = System.Text.RegularExpressions.Regex.Replace(s, noiseWords, replacementString, _
                                     System.Text.RegularExpressions.RegexOptions.IgnoreCase)

        ' Matches that lie next to each other leave runs of spaces, which are collapsed here; for
        ' example "of the car" becomes "  car" and then " car".
        result = System.Text.RegularExpressions.Regex.Replace(result, "\s+", " ")

        ' Trimming removes any space left at either end, so "the red car" gives "red car" and "car
        ' 5 door" gives "car door"; an input made only of listed words gives "".
        Return result.Trim()

    End Function

#End Region

#Region "IDisposable Support"
    ''' <summary>
    ''' Set on the first Dispose call; later calls change nothing.
    ''' </summary>
    Private disposedValue As Boolean = False

    ''' <summary>
    ''' Dispose The Related Data In The DAO Instance
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Disposing releases only the cached row; the disposing flag is not checked because there
        ' is nothing else to release.
        If Not Me.disposedValue Then
            Me.DataObj = Nothing
        End If
        ' Set outside the If, so it stays True on every call after the first.
        Me.disposedValue = True
    End Sub
    ''' <summary>
    ''' Called by Using blocks such as the one in AddMCUserLogInTrans_WithoutExceptionHandling.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        ' Tells the garbage collector that no finalizer needs to run for this instance.
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
