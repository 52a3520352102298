' Declares the row type, the column list, the filter and sort types and one indexed property per
' column of the CustomFields data-access class. Each indexed property reads one column of the row
' with a given Serial and writes one column straight to the table. Reads share the cached row
' DataObj: a getter answers from it when it holds the same Serial and otherwise calls LoadItem,
' which replaces it. A setter runs an UPDATE of that single column, on its own connection or
' inside a caller's transaction, and then patches the cache only if the cache holds that Serial.
' EnumColumns, Criteria and SortColumn are the inputs that GetColumnName, Getfilters and
' GetSortQuery turn into SQL text.
Partial Public Class CustomFields_DAO
    Inherits SoftexDAO
    Implements IDisposable

    ''' <summary>
    ''' One CustomFields row. DBNull columns and columns not requested keep the defaults: 0, "" for
    ''' the two text fields, and the default Date for Servernow; the trailing comments give the SQL
    ''' column types.
    ''' </summary>
    Public Class CustomFieldInfo
        ''' <summary>
        ''' 0 stands for a row not yet stored: SaveData inserts for it, LoadItem leaves it 0 when no
        ''' row is found, and GetDataTable never returns rows with Serial 0.
        ''' </summary>
        Public Serial As Integer '  int
        Public Entitytype As Integer '  int
        Public Sidecode As Integer '  int
        Public Fieldname As String = "" '  nvarchar
        Public Fieldvalue As String = "" '  nvarchar
        Public Datatype As Integer '  int
        Public Scode As Integer '  int
        ''' <summary>
        ''' SaveData sends every column but this one; the Servernow setter writes it directly.
        ''' </summary>
        Public Servernow As Date '  datetime
        ''' <summary>
        ''' Serial of the custom field template the value belongs to; the grid helpers name each
        ''' property item "id" followed by this number.
        ''' </summary>
        Public Customfield As Integer '  int

    End Class
    ''' <summary>
    ''' Cached row shared by all the indexed properties. A getter returns its value only for the
    ''' Serial it holds, and loads any other Serial, until LoadItem or Dispose replaces it.
    ''' </summary>
    Private DataObj As CustomFieldInfo = Nothing

    ''' <summary>
    ''' Passes the connection string and database name on to SoftexDAO.
    ''' </summary>
    Public Sub New(ByVal ConStr_ As String, ByVal DBName_ As String)
        MyBase.New(ConStr_, DBName_)
    End Sub

    ''' <summary>
    ''' GetColumnName turns each member into its SQL name. NoColumnName maps to "" and lets a
    ''' Criteria write no column. GetDataTable also searches these member names for "serial" when
    ''' choosing a default numbering order, so renaming Serial changes how pages are ordered.
    ''' </summary>
    Public Enum EnumColumns
        Serial
        Entitytype
        Sidecode
        Fieldname
        Fieldvalue
        Datatype
        Scode
        Servernow
        Customfield
        NoColumnName
    End Enum

    ''' <summary>
    ''' Error_ has the value 0 and so is the default, which DeleteItem returns unless the delete
    ''' completes.
    ''' </summary>
    Public Enum EnumDeleteCustomField
        [Error_]
        Success
    End Enum
    ''' <summary>
    ''' One condition for Getfilters. The parameterless constructor leaves the enum fields at zero
    ''' and KeyValue at a plain Object; the full constructor defaults to an And_ joiner, no brackets
    ''' and And_ word joining.
    ''' </summary>
    Public Class Criteria
        Public ColName As EnumColumns = Nothing
        Public DataType As SoftexDAO.EnumDataType = Nothing
        Public KeyValue As Object = New Object
        Public Operation As SoftexDAO.EnumOperation = Nothing
        Public ConditionType As SoftexDAO.EnumCondition_And_Or = Nothing
        Public Position As SoftexDAO.EnumConditionPosition = Nothing
        ''' <summary>
        ''' Chooses how GetSearchQuery joins the words of a Contains value: And_, OR_, or no
        ''' separator for any other value.
        ''' </summary>
        Public ContainsType As SoftexDAO.EnumCondition_And_Or

        Public Sub New()
        End Sub
        ''' <summary>
        ''' Example: New Criteria(EnumColumns.Sidecode, EnumDataType.Int, 5, EnumOperation.Equal)
        ''' makes Getfilters write " and Sidecode", the Equal operator text and the literal 5.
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
    ''' One sort key for GetSortQuery, which wraps the column name in brackets and adds " desc" when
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
#Region ":: Pulic Property"

    ''' <summary>
    ''' Default indexed property. Get returns the cached row if it holds Serial; otherwise it loads the row by
    ''' Serial, which also caches it. If the load fails LoadItem returns Nothing, so this read
    ''' throws.
    ''' </summary>
    Default Public Property Entitytype(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Integer

        Get
            ' The cache answers only for the Serial it holds; any other Serial goes to the
            ' database.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Entitytype
            ' A Serial with no row loads as an object with Serial 0, so the cache never matches it
            ' and every read of that Serial queries again.
            Return CheckLoaded(LoadItem(Serial), Serial).Entitytype
        End Get

        Set(ByVal value As Integer)

            If UpdateDB Then

                ' Serial is written into the text as an integer literal while the new value
                ' travels as a parameter. Example: Serial 42 gives "Update CustomFields set
                ' [Entitytype]=@Entitytype where Serial=42".
                Dim SQLStr As New Text.StringBuilder("Update CustomFields set ")
                Dim ColName As String = GetColumnName(EnumColumns.Entitytype)

                SQLStr.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim DBcon As SqlClient.SqlConnection = Nothing
                ' True means the connection belongs to the caller's transaction, so it is neither
                ' opened, closed nor disposed here.
                Dim InternaConnection As Boolean = False

                If IsNothing(DBTrans) Then
                    DBcon = New SqlClient.SqlConnection(ConStr)
                Else
                    DBcon = DBTrans.Connection
                    InternaConnection = True
                End If

                Using CMD As New SqlClient.SqlCommand(SQLStr.ToString, DBcon)
                    SQLStr = Nothing
                    CMD.Parameters.AddWithValue("@" & ColName, value)
                    Try


                        If InternaConnection Then
                            ' The command has to be enlisted in the caller's transaction because
                            ' its connection already has that transaction pending.
                            CMD.Transaction = DBTrans
                        Else
                            DBcon.Open()
                        End If

                        ' Rows affected are not checked, so a Serial with no row completes without
                        ' error and changes nothing.
                        CMD.ExecuteNonQuery()

                        If Not InternaConnection Then DBcon.Close()

                    Catch ex As Exception
                        ' Inside a caller's transaction the failure is rethrown in a new Exception
                        ' that carries it, so the caller can roll back. Without a transaction it is
                        ' logged and thrown the same way, so the cache below is not updated.
                        If InternaConnection Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::CustomFields.Entitytype")
                        Throw New Exception(ex.Message, ex)

                    Finally
                        ' Only a connection created by this setter is disposed.
                        If Not InternaConnection Then DBcon.Dispose()

                    End Try

                End Using

            End If

            ' The cache is updated even when UpdateDB is False, so the cache can differ from the
            ' stored row. A cache that does not hold Serial is left as it is.
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Entitytype = value
            End If

        End Set

    End Property

    ''' <summary>
    ''' Together with Entitytype this column selects the set of rows that the grid load reads and
    ''' the grid save deletes and rewrites, so changing it moves a row into another entity's set.
    ''' </summary>
    Public Property Sidecode(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Integer

        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Sidecode
            Return CheckLoaded(LoadItem(Serial), Serial).Sidecode
        End Get

        Set(ByVal value As Integer)

            If UpdateDB Then

                Dim SQLStr As New Text.StringBuilder("Update CustomFields set ")
                Dim ColName As String = GetColumnName(EnumColumns.Sidecode)

                SQLStr.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim DBcon As SqlClient.SqlConnection = Nothing
                Dim InternaConnection As Boolean = False

                If IsNothing(DBTrans) Then
                    DBcon = New SqlClient.SqlConnection(ConStr)
                Else
                    DBcon = DBTrans.Connection
                    InternaConnection = True
                End If

                Using CMD As New SqlClient.SqlCommand(SQLStr.ToString, DBcon)
                    SQLStr = Nothing
                    CMD.Parameters.AddWithValue("@" & ColName, value)
                    Try


                        If InternaConnection Then
                            CMD.Transaction = DBTrans
                        Else
                            DBcon.Open()
                        End If

                        CMD.ExecuteNonQuery()

                        If Not InternaConnection Then DBcon.Close()

                    Catch ex As Exception
                        ' The original exception is kept as InnerException in both branches, so
                        ' callers can still inspect the SQL error details.
                        If InternaConnection Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::CustomFields.Sidecode")
                        Throw New Exception(ex.Message, ex)

                    Finally
                        If Not InternaConnection Then DBcon.Dispose()

                    End Try

                End Using

            End If

            If UpdateInternalObj Then
                ' With UpdateDB False this changes only a cache that already holds this Serial;
                ' otherwise the set has no effect.
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Sidecode = value
            End If

        End Set

    End Property

    ''' <summary>
    ''' The grid save stores each property item's label here, and the grid load shows it back as the
    ''' label.
    ''' </summary>
    Public Property Fieldname(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As String

        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Fieldname
            Return CheckLoaded(LoadItem(Serial), Serial).Fieldname
        End Get

        Set(ByVal value As String)

            If UpdateDB Then

                Dim SQLStr As New Text.StringBuilder("Update CustomFields set ")
                Dim ColName As String = GetColumnName(EnumColumns.Fieldname)

                SQLStr.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim DBcon As SqlClient.SqlConnection = Nothing
                Dim InternaConnection As Boolean = False

                If IsNothing(DBTrans) Then
                    DBcon = New SqlClient.SqlConnection(ConStr)
                Else
                    DBcon = DBTrans.Connection
                    InternaConnection = True
                End If

                Using CMD As New SqlClient.SqlCommand(SQLStr.ToString, DBcon)
                    SQLStr = Nothing
                    CMD.Parameters.AddWithValue("@" & ColName, value)
                    Try


                        If InternaConnection Then
                            CMD.Transaction = DBTrans
                        Else
                            DBcon.Open()
                        End If

                        CMD.ExecuteNonQuery()

                        If Not InternaConnection Then DBcon.Close()

                    Catch ex As Exception
                        If InternaConnection Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::CustomFields.Fieldname")
                        Throw New Exception(ex.Message, ex)

                    Finally
                        If Not InternaConnection Then DBcon.Dispose()

                    End Try

                End Using

            End If

            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Fieldname = value
            End If

        End Set

    End Property

    ''' <summary>
    ''' Always text: the grid code stores booleans as "1" or "0", dates as integer text and other
    ''' types as trimmed text, so a value set here must follow the same form for the row's Datatype
    ''' to load back into the grid.
    ''' </summary>
    Public Property Fieldvalue(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As String

        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Fieldvalue
            Return CheckLoaded(LoadItem(Serial), Serial).Fieldvalue
        End Get

        Set(ByVal value As String)

            If UpdateDB Then

                Dim SQLStr As New Text.StringBuilder("Update CustomFields set ")
                Dim ColName As String = GetColumnName(EnumColumns.Fieldvalue)

                SQLStr.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim DBcon As SqlClient.SqlConnection = Nothing
                Dim InternaConnection As Boolean = False

                If IsNothing(DBTrans) Then
                    DBcon = New SqlClient.SqlConnection(ConStr)
                Else
                    DBcon = DBTrans.Connection
                    InternaConnection = True
                End If

                Using CMD As New SqlClient.SqlCommand(SQLStr.ToString, DBcon)
                    SQLStr = Nothing
                    ' AddWithValue gives a String an nvarchar parameter, matching the column type
                    ' noted on CustomFieldInfo.
                    CMD.Parameters.AddWithValue("@" & ColName, value)
                    Try


                        If InternaConnection Then
                            CMD.Transaction = DBTrans
                        Else
                            DBcon.Open()
                        End If

                        CMD.ExecuteNonQuery()

                        If Not InternaConnection Then DBcon.Close()

                    Catch ex As Exception
                        If InternaConnection Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::CustomFields.Fieldvalue")
                        Throw New Exception(ex.Message, ex)

                    Finally
                        If Not InternaConnection Then DBcon.Dispose()

                    End Try

                End Using

            End If

            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Fieldvalue = value
            End If

        End Set

    End Property

    ''' <summary>
    ''' Holds an EnumFieldDataType value; the grid load picks the item type and parses Fieldvalue by
    ''' it, so changing it alone makes the stored text be read as the new type.
    ''' </summary>
    Public Property Datatype(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Integer

        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Datatype
            Return CheckLoaded(LoadItem(Serial), Serial).Datatype
        End Get

        Set(ByVal value As Integer)

            If UpdateDB Then

                Dim SQLStr As New Text.StringBuilder("Update CustomFields set ")
                Dim ColName As String = GetColumnName(EnumColumns.Datatype)

                SQLStr.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim DBcon As SqlClient.SqlConnection = Nothing
                Dim InternaConnection As Boolean = False

                If IsNothing(DBTrans) Then
                    DBcon = New SqlClient.SqlConnection(ConStr)
                Else
                    DBcon = DBTrans.Connection
                    InternaConnection = True
                End If

                Using CMD As New SqlClient.SqlCommand(SQLStr.ToString, DBcon)
                    SQLStr = Nothing
                    CMD.Parameters.AddWithValue("@" & ColName, value)
                    Try


                        If InternaConnection Then
                            CMD.Transaction = DBTrans
                        Else
                            DBcon.Open()
                        End If

                        CMD.ExecuteNonQuery()

                        If Not InternaConnection Then DBcon.Close()

                    Catch ex As Exception
                        If InternaConnection Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::CustomFields.Datatype")
                        Throw New Exception(ex.Message, ex)

                    Finally
                        If Not InternaConnection Then DBcon.Dispose()

                    End Try

                End Using

            End If

            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Datatype = value
            End If

        End Set

    End Property

    ''' <summary>
    ''' The grid save fills it from its Scode_ argument; the grid load does not read it.
    ''' </summary>
    Public Property Scode(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Integer

        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Scode
            Return CheckLoaded(LoadItem(Serial), Serial).Scode
        End Get

        Set(ByVal value As Integer)

            If UpdateDB Then

                Dim SQLStr As New Text.StringBuilder("Update CustomFields set ")
                Dim ColName As String = GetColumnName(EnumColumns.Scode)

                SQLStr.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim DBcon As SqlClient.SqlConnection = Nothing
                Dim InternaConnection As Boolean = False

                If IsNothing(DBTrans) Then
                    DBcon = New SqlClient.SqlConnection(ConStr)
                Else
                    DBcon = DBTrans.Connection
                    InternaConnection = True
                End If

                Using CMD As New SqlClient.SqlCommand(SQLStr.ToString, DBcon)
                    SQLStr = Nothing
                    CMD.Parameters.AddWithValue("@" & ColName, value)
                    Try


                        If InternaConnection Then
                            CMD.Transaction = DBTrans
                        Else
                            DBcon.Open()
                        End If

                        CMD.ExecuteNonQuery()

                        If Not InternaConnection Then DBcon.Close()

                    Catch ex As Exception
                        If InternaConnection Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::CustomFields.Scode")
                        Throw New Exception(ex.Message, ex)

                    Finally
                        If Not InternaConnection Then DBcon.Dispose()

                    End Try

                End Using

            End If

            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Scode = value
            End If

        End Set

    End Property

    ''' <summary>
    ''' LoadItem and GetListDataObj read it with CDate; a DBNull column leaves the default Date in
    ''' the cached row.
    ''' </summary>
    Public Property Servernow(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Date

        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Servernow
            Return CheckLoaded(LoadItem(Serial), Serial).Servernow
        End Get

        Set(ByVal value As Date)

            If UpdateDB Then

                Dim SQLStr As New Text.StringBuilder("Update CustomFields set ")
                Dim ColName As String = GetColumnName(EnumColumns.Servernow)

                SQLStr.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim DBcon As SqlClient.SqlConnection = Nothing
                Dim InternaConnection As Boolean = False

                If IsNothing(DBTrans) Then
                    DBcon = New SqlClient.SqlConnection(ConStr)
                Else
                    DBcon = DBTrans.Connection
                    InternaConnection = True
                End If

                Using CMD As New SqlClient.SqlCommand(SQLStr.ToString, DBcon)
                    SQLStr = Nothing
                    ' AddWithValue sends a Date as a datetime parameter, matching the column type.
                    CMD.Parameters.AddWithValue("@" & ColName, value)
                    Try


                        If InternaConnection Then
                            CMD.Transaction = DBTrans
                        Else
                            DBcon.Open()
                        End If

                        CMD.ExecuteNonQuery()

                        If Not InternaConnection Then DBcon.Close()

                    Catch ex As Exception
                        If InternaConnection Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::CustomFields.Servernow")
                        Throw New Exception(ex.Message, ex)

                    Finally
                        If Not InternaConnection Then DBcon.Dispose()

                    End Try

                End Using

            End If

            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Servernow = value
            End If

        End Set

    End Property

    ''' <summary>
    ''' Template serial: the grid load builds the item name "id" plus this value and looks up the
    ''' template description with it, and the grid save parses it back from the name, so it has to
    ''' match a serial in the templates cache.
    ''' </summary>
    Public Property Customfield(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Integer

        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Customfield
            Return CheckLoaded(LoadItem(Serial), Serial).Customfield
        End Get

        Set(ByVal value As Integer)

            If UpdateDB Then

                Dim SQLStr As New Text.StringBuilder("Update CustomFields set ")
                Dim ColName As String = GetColumnName(EnumColumns.Customfield)

                ' Example: Serial 42 with value 17 runs "Update CustomFields set
                ' [Customfield]=@Customfield where Serial=42" with @Customfield set to 17.
                SQLStr.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim DBcon As SqlClient.SqlConnection = Nothing
                Dim InternaConnection As Boolean = False

                If IsNothing(DBTrans) Then
                    DBcon = New SqlClient.SqlConnection(ConStr)
                Else
                    DBcon = DBTrans.Connection
                    InternaConnection = True
                End If

                Using CMD As New SqlClient.SqlCommand(SQLStr.ToString, DBcon)
                    SQLStr = Nothing
                    CMD.Parameters.AddWithValue("@" & ColName, value)
                    Try


                        If InternaConnection Then
                            CMD.Transaction = DBTrans
                        Else
                            DBcon.Open()
                        End If

                        CMD.ExecuteNonQuery()

                        If Not InternaConnection Then DBcon.Close()

                    Catch ex As Exception
                        If InternaConnection Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::CustomFields.Customfield")
                        Throw New Exception(ex.Message, ex)

                    Finally
                        If Not InternaConnection Then DBcon.Dispose()

                    End Try

                End Using

            End If

            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Customfield = value
            End If

        End Set

    End Property

#End Region

End Class
