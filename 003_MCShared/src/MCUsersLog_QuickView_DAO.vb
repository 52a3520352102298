Imports System.Data.SqlClient
Imports System.Text
Imports System.Text.RegularExpressions

''' <summary>
''' Read-only queries over the MCUsersLog_QuickView view. Each call without a transaction uses its
''' own connection.
''' </summary>
Public Class MCUsersLog_QuickView_DAO
    Inherits SoftexDAO
    Implements IDisposable

#Region "Local variables"

    Private DataObj As MCUsersLog_QuickViewInfo = Nothing

#End Region

#Region "Constructors"

    ''' <summary>
    ''' Create MCUsersLog_QuickView_DAO instance using the normal constructor without sharing the DataObj, 
    ''' and each object has it's local connection and transaction
    ''' </summary>
    ''' <param name="_ConStr"></param>
    ''' <param name="_DBName"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal _ConStr As String, ByVal _DBName As String)
        Mybase.New(_ConStr, _DBName)
    End Sub

#End Region

    Public Function GetDataTable(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), _
                Optional ByVal RowNumber As RangeInfo = Nothing, Optional ByVal ResultsCount As Integer = 0, _
                Optional ByVal SortColumns As List(Of SortColumn) = Nothing, _
                Optional ByVal RandomResults As Boolean = False, Optional ByVal GroupBy As List(Of EnumColumns) = Nothing, _
                Optional ByRef DBTrans As SqlTransaction = Nothing) As DataSet

        Dim MainQuery As StringBuilder = New StringBuilder()
        Dim pList As List(Of SqlParameter) = New List(Of SqlParameter)()
        Dim NumberedCols As Boolean = False
        ' Paging is used only when RowNumber is given and enabled; otherwise a plain select with
        ' optional top is built.
        If Not IsNothing(RowNumber) AndAlso RowNumber.Enable Then
            NumberedCols = True
        End If

        With MainQuery
            If NumberedCols Then
                .Append("with tbl as (select ")
            Else
                .Append("select ")
                If ResultsCount > 0 Then
                    .Append(" top ").Append(ResultsCount).Append(" ")
                End If
            End If

            'append columns to select
            For Each cl As EnumColumns In Cols
                ' Each column is followed by a comma. In paged mode that comma separates it from
                ' the Row_number column; otherwise the trailing one is removed after the loop.
                .Append(GetColumnName(cl)).Append(",")
            Next

            'append extra column for row_number() funciton
            If NumberedCols Then
                .Append("Row_number() over ( order by ")
                Dim SortExists As Boolean = True
                If Not IsNothing(SortColumns) Then
                    If SortColumns.Count > 0 Then
                        ' GetSortQuery returns text starting with " order by ", which is cut off
                        ' because the over clause already has it. RandomResults only takes effect
                        ' here when sort columns exist.
                        .Append(GetSortQuery(SortColumns, RandomResults).Substring(" order by ".Length))
                    Else
                        SortExists = False
                    End If
                Else
                    SortExists = False
                End If

                ' With no sort columns, rows are numbered by serial if the enum has a member with
                ' that name (case-insensitive) and a group by does not leave serial out, else by the
                ' first requested column.
                If Not SortExists Then
                    'get serial if it's a member and use it as the default order else use the first col as default
                    Dim cols_arr() As String = [Enum].GetNames(GetType(EnumColumns))
                    'get serial if it's member
                    For i As Integer = 0 To cols_arr.Length - 1
                        If cols_arr(i).ToLower() = "serial" AndAlso (IsNothing(GroupBy) OrElse GroupBy.Count = 0 OrElse GroupBy.Contains(EnumColumns.Serial)) Then
                            .Append("serial")
                            SortExists = True
                            Exit For
                        End If
                    Next
                    'serial not found in columns, so order by first column
                    If Not SortExists Then
                        .Append(GetColumnName(Cols(0)))
                    End If
                End If
                .Append(") as 'RowNumber'")
            Else
                'remove last comm char from cols list 
                .Remove(.Length - 1, 1)
            End If

            ' The fixed Serial<>0 predicate gives every filter something to attach to, since
            ' Getfilters writes " and "/" or " before each criterion. It also means rows with
            ' Serial 0 are never returned.
            .Append(" From [MCUsersLog_QuickView] where ").Append(GetColumnName(EnumColumns.Serial)) _
            .Append("<>0 ")

            'Adding filter to select command
            .Append(Getfilters(Filters, pList))

            'Adding group by to select command
            If Not IsNothing(GroupBy) AndAlso GroupBy.Count > 0 Then
                ' Every selected column, and any Row_number order column, must appear in this list
                ' or SQL Server rejects the query.
                .Append(" Group by ")
                For Each cl As EnumColumns In GroupBy
                    .Append(GetColumnName(cl)).Append(",")
                Next

                'remove last comm char from cols list 
                .Remove(.Length - 1, 1)
            End If

            If Not NumberedCols Then
                'Adding order by to select command
                .Append(GetSortQuery(SortColumns, RandomResults))
            Else
                .Append(")select ")
                ' Snapshot taken here on purpose: it ends with ")select " so it can be reused
                ' after the ";" to build the count query.
                Dim str As String = MainQuery.ToString()
                ' In paged mode top applies to the outer select, i.e. within the requested
                ' RowNumber range.
                If ResultsCount > 0 Then
                    .Append(" top ").Append(ResultsCount)
                End If
                .Append(" * from tbl")

                'to get requested rows only from RowNumber lower till higher values
                If RowNumber.Enable Then
                    ' between is inclusive: FromValue 11 and ToValue 20 return up to 10 rows,
                    ' further capped by ResultsCount.
                    .Append(" where RowNumber between ").Append(CInt(RowNumber.FromValue)).Append(" and ") _
                    .Append(CInt(RowNumber.ToValue))
                End If
                .Append(" order by RowNumber")
                ' The second statement repeats the whole CTE text captured before top and the
                ' RowNumber range were added, so RowsCount counts every filtered row, not just the
                ' page. The DataSet then holds two tables: the page rows and a one-row count.
                .Append(";").Append(str).Append(" count(*) as RowsCount from tbl")
                str = Nothing
            End If
        End With

        Dim Ds As New DataSet("D")
        Dim MyCon As SqlConnection = Nothing            'connection to SQL server

        'to specify connection
        If IsNothing(DBTrans) Then
            ' No transaction: a new connection is used; SqlDataAdapter.Fill opens and closes a
            ' closed connection itself.
            MyCon = New SqlConnection(ConStr)
        Else
            MyCon = DBTrans.Connection
        End If

        Using Cmd As SqlCommand = New SqlCommand(MainQuery.ToString(), MyCon)

            MainQuery = Nothing
            'Adding parameters if Any
            If pList.Count > 0 Then
                For Each P As SqlParameter In pList
                    Cmd.Parameters.Add(P)
                Next
                pList.Clear()
            End If
            pList = Nothing

            'to specify global transaction
            If Not IsNothing(DBTrans) Then
                ' SqlCommand requires its Transaction to be set when its connection has a pending
                ' local transaction.
                Cmd.Transaction = DBTrans
            End If

            Using Sqd As SqlDataAdapter = New SqlDataAdapter(Cmd)
                Try
                    Sqd.Fill(Ds)
                    For i As Integer = 0 To Ds.Tables.Count - 1
                        ' Tables are renamed d0, d1, …; with paging d0 is the rows and d1 the
                        ' count.
                        Ds.Tables(i).TableName = "d" & i
                    Next

                Catch ex As Exception
                    ' Without a transaction the error is only logged and the DataSet is returned
                    ' with whatever was filled, possibly no tables. With a transaction the error
                    ' is rethrown to the caller.
                    LogError(ex, " ::MCUsersLog_QuickView.GetDataTable")
                    If Not IsNothing(DBTrans) Then Throw New Exception(ex.ToString())
                End Try
            End Using
        End Using

        Return Ds
    End Function

    Public Function GetListDataObj(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), _
                Optional ByVal RowNumber As RangeInfo = Nothing, Optional ByVal ResultsCount As Integer = 0, _
                Optional ByVal SortColumns As List(Of SortColumn) = Nothing, _
                Optional ByVal GroupBy As List(Of EnumColumns) = Nothing) As List(Of MCUsersLog_QuickViewInfo)

        Dim objList As List(Of MCUsersLog_QuickViewInfo) = New List(Of MCUsersLog_QuickViewInfo)()
        Try

            ' Only the first table is read. If GetDataTable returned an empty DataSet, this throws
            ' and the method returns Nothing. Fields for columns not in Cols, or read as DBNull,
            ' keep their defaults.
            For Each R As DataRow In GetDataTable(Cols, Filters, RowNumber, ResultsCount, SortColumns, False, GroupBy).Tables(0).Rows
                Dim obj As MCUsersLog_QuickViewInfo = New MCUsersLog_QuickViewInfo()

                For Each C As EnumColumns In Cols
                    Select Case C

                        Case EnumColumns.Serial
                            If Not IsDBNull(R(GetColumnName(C))) Then
                                obj.Serial = CInt(R(GetColumnName(C)))
                            End If

                        Case EnumColumns.Movedate
                            If Not IsDBNull(R(GetColumnName(C))) Then
                                obj.Movedate = CInt(R(GetColumnName(C)))
                            End If

                        Case EnumColumns.Actiontype
                            If Not IsDBNull(R(GetColumnName(C))) Then
                                obj.Actiontype = CInt(R(GetColumnName(C)))
                            End If

                        Case EnumColumns.Entitytype
                            If Not IsDBNull(R(GetColumnName(C))) Then
                                obj.Entitytype = CInt(R(GetColumnName(C)))
                            End If

                        Case EnumColumns.Userremarks
                            If Not IsDBNull(R(GetColumnName(C))) Then
                                obj.Userremarks = CStr(R(GetColumnName(C)))
                            End If

                        Case EnumColumns.Scode
                            If Not IsDBNull(R(GetColumnName(C))) Then
                                obj.Scode = CInt(R(GetColumnName(C)))
                            End If

                        Case EnumColumns.Sidecode
                            If Not IsDBNull(R(GetColumnName(C))) Then
                                obj.Sidecode = CInt(R(GetColumnName(C)))
                            End If

                        Case EnumColumns.Actioncategory
                            If Not IsDBNull(R(GetColumnName(C))) Then
                                obj.Actioncategory = CInt(R(GetColumnName(C)))
                            End If

                        Case EnumColumns.Servernow
                            If Not IsDBNull(R(GetColumnName(C))) Then
                                obj.Servernow = CDate(R(GetColumnName(C)))
                            End If

                        Case EnumColumns.ServerNowX
                            If Not IsDBNull(R(GetColumnName(C))) Then
                                obj.ServerNowX = CInt(R(GetColumnName(C)))
                            End If

                    End Select
                Next
                objList.Add(obj)
            Next

        Catch ex As Exception
            LogError(ex, " :: MCUsersLog_QuickView.GetListDataObj")
            objList = Nothing
        End Try
        Return objList
    End Function


    ''' <summary>
    ''' Builds an info object from the given values; no database access.
    ''' </summary>
    Public Function GetObject( _
                    ByVal Serial As Integer, _
                    ByVal Movedate As Integer, _
                    ByVal Actiontype As Integer, _
                    ByVal Entitytype As Integer, _
                    ByVal Userremarks As String, _
                    ByVal Scode As Integer, _
                    ByVal Sidecode As Integer, _
                    ByVal Actioncategory As Integer, _
                    ByVal Servernow As DateTime, _
                    ByVal ServerNowX As Integer) As MCUsersLog_QuickViewInfo

        Dim obj As MCUsersLog_QuickViewInfo = New MCUsersLog_QuickViewInfo()

        With obj
            .Serial = Serial
            .Movedate = Movedate
            .Actiontype = Actiontype
            .Entitytype = Entitytype
            .Userremarks = Userremarks
            .Scode = Scode
            .Sidecode = Sidecode
            .Actioncategory = Actioncategory
            .Servernow = Servernow
            .ServerNowX = ServerNowX
        End With

        Return obj
    End Function

    ''' <summary>
    ''' to get Column name from Enum
    ''' </summary>
    ''' <param name="Col"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetColumnName(Col As EnumColumns) As String

        If Col = EnumColumns.Serial Then
            Return "Serial"

        ElseIf Col = EnumColumns.Movedate Then
            Return "Movedate"

        ElseIf Col = EnumColumns.Actiontype Then
            Return "Actiontype"

        ElseIf Col = EnumColumns.Entitytype Then
            Return "Entitytype"

        ElseIf Col = EnumColumns.Userremarks Then
            Return "Userremarks"

        ElseIf Col = EnumColumns.Scode Then
            Return "Scode"

        ElseIf Col = EnumColumns.Sidecode Then
            Return "Sidecode"

        ElseIf Col = EnumColumns.Actioncategory Then
            Return "Actioncategory"

        ElseIf Col = EnumColumns.Servernow Then
            Return "Servernow"

        ElseIf Col = EnumColumns.ServerNowX Then
            Return "ServerNowX"

        ElseIf Col = EnumColumns.NoColumnName Then
            ' NoColumnName maps to an empty name; criteria with it write no column text.
            Return ""

        End If

        ' Members not listed above fall back to their enum name.
        Return Col.ToString()
    End Function

    ''' <summary>
    ''' Use for order by statement
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetSortQuery(ByVal SortCols As List(Of SortColumn), Optional ByVal RandomResults As Boolean = False) As String
        Dim Str As New StringBuilder()
        With Str
            If Not IsNothing(SortCols) AndAlso SortCols.Count > 0 Then
                .Append(" order by ")
                For Each cl As SortColumn In SortCols
                    ' Example: [Serial] desc,[Movedate]. Names are bracketed so they read as
                    ' identifiers.
                    .Append("[").Append(GetColumnName(cl.Column)).Append("]").Append(IIf(cl.IsDesc, " desc", "")).Append(",")
                Next
                .Remove(.Length - 1, 1)
            End If

            If RandomResults Then
                If Str.Length > 0 Then
                    .Append(",").Append("newid()")
                Else
                    ' Random order alone when no sort columns are given; otherwise newid() only
                    ' breaks ties after them.
                    .Append(" order by newid() ")
                End If
            End If
        End With

        Return Str.ToString()
    End Function

    ''' <summary>
    ''' Use for filteration in the WHERE statment
    ''' </summary>
    ''' <param name="Filters"></param>
    ''' <param name="PList">List of parameters to assign the new paramater to it(updated parameters)</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Getfilters(ByVal Filters As List(Of Criteria), ByRef PList As List(Of SqlParameter)) As String
        Dim str As StringBuilder = New StringBuilder()
        If Not IsNothing(Filters) Then
            With str
                Dim RangeisEnabled As Boolean = True            'used only for range values filter type
                For Each ct As Criteria In Filters
                    'RangeisEnabled used only for range values filter type
                    'enable range filter only
                    RangeisEnabled = True

                    'check if DataType is EnumDataType.RangeValues and if RangeInfo is enabled 
                    If ct.DataType = EnumDataType.RangeValues AndAlso Not IsNothing(ct.KeyValue) Then
                        'RangeisEnabled is true only when Rang filter type is enabled  
                        RangeisEnabled = DirectCast(ct.KeyValue, RangeInfo).Enable
                    End If
                    'move to the next item in filters list if RangeisEnabled is false, otherwise continue.
                    If Not RangeisEnabled Then Continue For

                    'append condition AND or OR (if its the first value in <Filters> then NO condition is added)
                    Select Case ct.ConditionType
                        ' The joiner is written before the criterion. With the fixed Serial<>0
                        ' predicate ahead of it, the first criterion needs And_ or OR_; Empty_
                        ' would leave two conditions side by side.
                        Case EnumCondition_And_Or.And_
                            .Append(" and ")
                        Case EnumCondition_And_Or.OR_
                            .Append(" or ")
                        Case EnumCondition_And_Or.Empty_
                    End Select

                    'append open bracket before all conditions (no column name is needed). (ex:(col1=1 and col2=5 or col7=''asd'')
                    Select Case ct.Position
                        Case EnumConditionPosition.OpenBracket
                            .Append("(")
                    End Select

                    'append operation before columns name in case (contains)
                    Select Case ct.Operation
                        Case EnumOperation.Contains
                            ' For Contains the operator comes first and the column and value
                            ' become its arguments, e.g. contains(Userremarks, @Userremarks0).
                            .Append(GetOperation(ct.Operation)).Append("(")
                    End Select

                    'Append column name
                    Select Case ct.ColName
                        Case EnumColumns.NoColumnName

                        Case Else
                            .Append(GetColumnName(ct.ColName))
                    End Select

                    'add condition between columns (=,>,<,in,Contains,..etc)
                    'case (contains) is handeld once (befor adding column name)
                    Select Case ct.Operation
                        Case EnumOperation.Contains
                            .Append(", ")
                        Case EnumOperation.NO_Operation
                        Case Else
                            .Append(GetOperation(ct.Operation))
                    End Select

                    'add data type to the list of WHERE conditions
                    'note that text is passed as a parameter and int value is appended directly
                    Select Case ct.DataType
                        Case EnumDataType.Txt
                            Dim pName As String = "@" & GetColumnName(ct.ColName) & PList.Count
                            If ct.Operation = EnumOperation.Contains Then
                                'in case of contains, the Getsearchquery() will prepare string of Ands or Or Of Near statment
                                PList.Add(New SqlParameter(pName, GetSearchQuery(ct.KeyValue.ToString(), ct.ContainsType)))
                            Else
                                'in case of text use ToString as the parameter value
                                PList.Add(New SqlParameter(pName, ct.KeyValue.ToString()))
                            End If
                            .Append(pName)
                        Case EnumDataType.ListOfInteger
                            .Append(GetSerialsStrFromList(ct.KeyValue))

                        Case EnumDataType.Int
                            ' Int values are written into the SQL text as numbers.
                            .Append(CInt(ct.KeyValue))
                        Case EnumDataType.RangeValues
                            If RangeisEnabled Then
                                Dim rng As RangeInfo = DirectCast(ct.KeyValue, RangeInfo)
                                ' Writes two parameters, "@From And @To", after the operation
                                ' text; the value is a RangeInfo.
                                PList.Add(New SqlParameter("@" & GetColumnName(ct.ColName) & PList.Count, rng.FromValue))
                                PList.Add(New SqlParameter("@" & GetColumnName(ct.ColName) & PList.Count, rng.ToValue))
                                str.Append(PList(PList.Count - 2).ParameterName).Append(" And ").Append(PList(PList.Count - 1).ParameterName)
                                rng = Nothing
                            End If
                        Case EnumDataType.No_DATA

                        Case Else
                            ' Any other data type sends KeyValue as a parameter.
                            PList.Add(New SqlParameter("@" & GetColumnName(ct.ColName) & PList.Count, ct.KeyValue))
                            .Append(PList(PList.Count - 1).ParameterName)
                    End Select

                    'append closed bracket after all condtiions (no column name is needed). (ex:((col1=1 and col2=5) or (col7=''asd''))
                    Select Case ct.Operation
                        Case EnumOperation.Contains
                            .Append(")")
                    End Select
                    Select Case ct.Position
                        Case EnumConditionPosition.CloseBracket
                            .Append(")")
                    End Select

                Next
            End With
        End If
        Return str.ToString()
    End Function

    ''' <summary>
    ''' Use when using Contains operation
    ''' </summary>
    ''' <param name="Str"></param>
    ''' <param name="ContainsType"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetSearchQuery(ByVal Str As String, Optional ByVal ContainsType As EnumCondition_And_Or = EnumCondition_And_Or.And_) As String
        Dim strbl As New StringBuilder()
        ' Splits on spaces, dropping the empty tokens that repeated spaces would give.
        ' A Nothing argument throws here.
        Dim substr() As String = Str.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        Dim i As Integer = 0
        Dim IsNearCondition As Boolean = False
        With strbl
            ' Tokens are joined with And/Or per ContainsType. A token with an odd number of double
            ' quotes toggles near mode, in which tokens are joined with " near " instead, unless
            ' either side is a lone quote. Example with And_: red "big car" blue gives red And
            ' "big near car" And blue.
            While i < substr.Length
                If i <> 0 Then
                    If IsNearCondition Then
                        If substr(i - 1) <> """" And substr(i) <> """" Then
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
                If (substr(i).Length - substr(i).Replace("""", "").Length) Mod 2 = 1 Then
                    If IsNearCondition Then
                        IsNearCondition = False
                    Else
                        IsNearCondition = True
                    End If
                End If

                strbl.Append(substr(i))
                i += 1
            End While
        End With

        Return strbl.ToString()
    End Function

    Public Function StripNoiseWords(ByVal s As String) As String
        ' Stripping all noise words out. Must try and compress spaces afterwards
        Dim removelist As String = "\s?\b(?:about|1|after|2|all|also|3|an|4|and|5|another|6|any|7|are|8|" + _
        "as|9|at|0|be|$|because|been|before|being|between|" + _
        "both|but|by|came|can|come|could|did|do|does|each|else|for|from|get|got|has|had|" + _
        "he|have|her|here|him|himself|his|how|if|in|into|is|it|its|just|like|make|" + _
        "many|me|might|more|most|much|must|my|never|no|now|of|on|only|or|other|" + _
        "our|out|over|re|said|same|see|should|since|so|some|still|such|take|than|that|" + _
        "the|their|them|then|there|these|they|this|those|through|to|too|under|up|" + _
        "use|very|want|was|way|we|well|were|what|when|where|which|while|who|will|" + _
        "with|would|you|your|a|b|c|d|e|f|g|h|i|j|k|l|m|n|o|p|q|r|s|t|u|v|w|x|y|z)\b\s?"

        ' Each listed word, single letter, or digit is removed whole-word and
        ' case-insensitively, with up to one whitespace on each side. Example: "The report of 2
        ' users" becomes "report users" after compressing and trimming.
        Dim R As String = Regex.Replace(s, removelist, " ", RegexOptions.IgnoreCase)

        ' Step 2, compress spaces
        R = Regex.Replace(R, "\s+", " ")

        ' Trim leading and trailing spaces
        Return R.Trim()
    End Function

#Region "enumerations for table"
    ''' <summary>
    ''' Names match the view's column names through GetColumnName. A new member also needs a case in
    ''' GetListDataObj or it is selected but never copied.
    ''' </summary>
    Public Enum EnumColumns
        Serial
        Movedate
        Actiontype
        Entitytype
        Userremarks
        Scode
        Sidecode
        Actioncategory
        Servernow
        ServerNowX
        NoColumnName
    End Enum
    Public Enum EnumDeleteMCUsersLog_QuickView
        Error_
        Success
    End Enum
#End Region

#Region "Info Class"
    Public Class MCUsersLog_QuickViewInfo

        Public Serial As Integer
        Public Movedate As Integer
        Public Actiontype As Integer
        Public Entitytype As Integer
        Public Userremarks As String = ""
        Public Scode As Integer
        Public Sidecode As Integer
        Public Actioncategory As Integer
        Public Servernow As Date
        Public ServerNowX As Integer

    End Class

    'Ex: Name = @Name and Id >=100 and Address in {'A','B'}
    Public Class Criteria
        ''' <summary>
        ''' Fields set to Nothing take the first member of their enum.
        ''' </summary>
        Public ColName As EnumColumns = Nothing
        Public DataType As EnumDataType = Nothing
        Public KeyValue As New Object
        Public Operation As EnumOperation = Nothing
        Public ConditionType As EnumCondition_And_Or = Nothing
        Public Position As EnumConditionPosition = Nothing
        Public ContainsType As EnumCondition_And_Or

        Public Sub New()

        End Sub
        Public Sub New(ByVal Column As EnumColumns, ByVal DataType_ As EnumDataType, ByVal Value As Object, _
                        ByVal Operation_ As EnumOperation, Optional ByVal CondType As EnumCondition_And_Or = EnumCondition_And_Or.And_, _
                        Optional ByVal ConditionPosition As EnumConditionPosition = EnumConditionPosition.NoBrackets, _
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

    Public Class SortColumn
        Public Column As EnumColumns = Nothing
        ''' <summary>
        ''' Defaults to ascending.
        ''' </summary>
        Public IsDesc As Boolean = False                  'Ascending

        Public Sub New(ByVal Col As EnumColumns, Optional ByVal IsDescending As Boolean = False)
            Me.Column = Col
            Me.IsDesc = IsDescending
        End Sub
    End Class
#End Region

#Region "IDisposable Code"
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Only clears DataObj, and only on the first call; later calls just set the flag again.
        If Not Me.disposedValue Then
            Me.DataObj = Nothing
        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
