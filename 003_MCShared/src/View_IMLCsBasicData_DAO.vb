' Reads rows from the View_IMLCsBasicData view through SQL built at run time. GetDataTable builds
' the select list with GetColumnName, the where clause with Getfilters and the ordering with
' GetSortQuery. Getfilters fills a shared SqlParameter list through AddFilterParameter and
' GetSearchQuery. The query then runs on a new connection or on a caller's transaction. With
' paging, the query is wrapped in a CTE, and a second statement counts every matching row.
' GetListDataObj maps the first result table onto View_IMLCsBasicDataInfo objects, and the nested
' Criteria and SortColumn classes describe the filters and sort order that callers pass in.
Imports Microsoft.VisualBasic
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Text
Imports System.Text.RegularExpressions

Public Class View_IMLCsBasicData_DAO
    Inherits SoftexDAO
    Implements IDisposable

    ''' <summary>
    ''' Dispose sets this field back to Nothing.
    ''' </summary>
    Private DataObj As View_IMLCsBasicDataInfo = Nothing
    ' To detect redundant calls
    Private disposedValue As Boolean = False

    ''' <summary>
    ''' The connection string and database name go to the SoftexDAO base. GetDataTable later opens
    ''' its own connection from ConStr when no transaction is given.
    ''' </summary>
    Sub New(ByVal _ConStr As String, ByVal _DBName As String)
        MyBase.New(_ConStr, _DBName)
    End Sub

    ''' <summary>
    ''' Returns a DataSet whose tables are renamed d0, d1 and so on. Without paging there is one
    ''' table. With an enabled RowNumber range, d0 holds the page and d1 holds a single RowsCount
    ''' value for the whole filtered set.
    ''' </summary>
    Public Function GetDataTable(ByVal Cols As List(Of EnumColumns),
                                 ByVal Filters As List(Of Criteria),
                            Optional ByVal RowNumber As RangeInfo = Nothing,
                            Optional ByVal ResultsCount As Integer = 0,
                            Optional ByVal SortColumns As List(Of SortColumn) = Nothing,
                            Optional ByVal RandomResults As Boolean = False,
                            Optional ByVal GroupBy As List(Of EnumColumns) = Nothing,
                            Optional ByRef DBTrans As SqlClient.SqlTransaction = Nothing) As DataSet

        Dim sbQ As New Text.StringBuilder
        Dim PList As New List(Of SqlClient.SqlParameter)
        Dim RowNum As Boolean = False
        ' Paging is used only when a range is given and its Enable flag is set. Otherwise the
        ' range is ignored.
        If Not IsNothing(RowNumber) AndAlso RowNumber.Enable Then
            RowNum = True
        End If
        'start
        With sbQ
            If RowNum Then .Append("with tbl as (select ") Else .Append("select ")
            ' With paging, TOP is not written inside the CTE. It goes on the outer select instead,
            ' so it caps the page rather than the rows being numbered.
            If ResultsCount > 0 AndAlso Not RowNum Then .Append(" top ").Append(ResultsCount).Append(" ")
            For Each C In Cols
                .Append(GetColumnName(C)).Append(",")
            Next
            If RowNum Then
                ' ROW_NUMBER needs an ORDER BY. The sort columns are used when present, so the
                ' numbering follows the order the caller asked for.
                .Append("Row_number() over ( order by ")
                Dim SortCor As Boolean = True
                If Not IsNothing(SortColumns) Then
                    If SortColumns.Count > 0 Then
                        ' GetSortQuery returns text that starts with " order by ". Cutting that
                        ' exact prefix leaves only the column list inside OVER(), for example
                        ' "[Bank] desc,[Lcname]".
                        .Append(GetSortQuery(SortColumns, RandomResults).Substring(" order by ".Length))
                    Else : SortCor = False
                    End If
                Else : SortCor = False
                End If

                ' When there are no sort columns, RandomResults has no effect on the numbering.
                ' The code looks for an EnumColumns member named serial. None of the members shown
                ' here is named exactly that once lowercased, so the first requested column is
                ' used.
                If Not SortCor Then
                    Dim sArr = System.Enum.GetNames(GetType(EnumColumns))
                    For i = 0 To sArr.Length - 1
                        If sArr(i).ToLower = "serial" Then
                            .Append("serial")
                            SortCor = True
                            Exit For
                        End If
                    Next
                    If SortCor = False Then
                        ' Cols must hold at least one column here, or indexing Cols(0) throws.
                        .Append(GetColumnName(Cols(0)))
                    End If
                End If

                .Append(") as 'RowNumber'")
            Else : .Remove(.Length - 1, 1)
            End If

            .Append(" From [View_IMLCsBasicData] ")
            ' The always-true condition lets every criterion from Getfilters begin with " and " or
            ' " or " without checking whether it is the first one.
            .Append("where 0 = 0 ")
            .Append(Getfilters(Filters, PList))

            ' With grouping, SQL Server requires each selected column to appear in GROUP BY or
            ' inside an aggregate. The code does not check this.
            If Not IsNothing(GroupBy) AndAlso GroupBy.Count > 0 Then
                .Append(" Group by ")
                For Each gc In GroupBy
                    .Append(GetColumnName(gc)).Append(",")
                Next
                ' Drops the comma left after the last group column.
                .Remove(.Length - 1, 1)
            End If

            ' Without paging, the ORDER BY goes on the outer query. With paging, the CTE is ordered
            ' only by ROW_NUMBER, since SQL Server rejects ORDER BY inside a CTE without TOP, and
            ' the outer select orders the page by RowNumber.
            If Not RowNum Then .Append(GetSortQuery(SortColumns, RandomResults))
            ' Closes the CTE and adds the outer select over it. For a range From 11 To 20, the
            ' rows numbered 11 through 20 are returned in RowNumber order.
            If RowNum Then
                .Append(")")

                .Append("select ")
                ' Captures "with tbl as (...)select " before the outer clauses are added. This
                ' lets the count statement reuse the same CTE text, with the same @f parameters.
                Dim tmpQuery As String = .ToString
                If ResultsCount > 0 Then .Append(" top ").Append(ResultsCount)
                .Append(" * from tbl")
                ' Always true here, because RowNum is set only when Enable is set.
                If RowNumber.Enable Then
                    .Append(" where RowNumber between ").Append(CInt(RowNumber.FromValue)).Append(" and ").Append(CInt(RowNumber.ToValue))
                End If
                .Append(" order by RowNumber")
                ' Produces a second statement, "with tbl as (...) select count(*) as RowsCount
                ' from tbl". It counts every matching row, ignoring the page bounds and TOP.
                .Append(";").Append(tmpQuery).Append(" count(*) as RowsCount from tbl")
                tmpQuery = Nothing
            End If
        End With

        Dim DS As New DataSet("D")
        Dim Con As SqlConnection = Nothing

        ' Without a transaction a new connection is created from ConStr. SqlDataAdapter.Fill opens
        ' a closed connection and closes it again afterwards.
        If IsNothing(DBTrans) Then
            Con = New SqlConnection(ConStr)
        Else : Con = DBTrans.Connection
        End If
        Dim cmd As New SqlCommand(sbQ.ToString, Con)
        Try
            sbQ = Nothing
            'Filling The Parameters
            If PList.Count > 0 Then
                ' The parameters collected by Getfilters are moved onto the command. Their @f0,
                ' @f1 names already appear in the SQL text.
                For Each P In PList
                    cmd.Parameters.Add(P)
                Next
                PList.Clear()
            End If
            PList = Nothing

            ' SqlClient requires a command on a connection with an open transaction to carry that
            ' transaction, or the command fails.
            If Not IsNothing(DBTrans) Then cmd.Transaction = DBTrans
            Using adptr As New SqlClient.SqlDataAdapter(cmd)
                Try
                    adptr.Fill(DS)
                    Dim x As Integer
                    For x = 0 To DS.Tables.Count - 1
                        DS.Tables(x).TableName = "d" & x
                    Next
                Catch ex As Exception
                    LogError(ex, " ::View_IMLCsBasicData.GetDataTable")
                    If Not IsNothing(DBTrans) Then
                        Throw (New Exception(ex.ToString))
                    End If
                End Try
            End Using
        Finally
            If Not cmd Is Nothing Then
                cmd.Dispose()
            End If
        End Try
        Return DS
    End Function

    ''' <summary>
    ''' Runs GetDataTable without random ordering or a transaction, and builds one object per row of
    ''' the first table. Only the requested columns are copied. A DBNull value leaves the field's
    ''' default, which is "" for strings and 0 for numbers. Any exception, including a DataSet with
    ''' no tables, is logged and Nothing is returned instead of a list.
    ''' </summary>
    Public Function GetListDataObj(ByVal Cols As List(Of EnumColumns),
                                   ByVal Filters As List(Of Criteria),
                                   Optional ByVal RowNumber As RangeInfo = Nothing,
                                   Optional ByVal ResultsCount As Integer = 0,
                                   Optional ByVal SortColumns As List(Of SortColumn) = Nothing,
                                   Optional ByVal GroupBy As List(Of EnumColumns) = Nothing) As List(Of View_IMLCsBasicDataInfo)
        Dim DataObjs As New List(Of View_IMLCsBasicDataInfo)
        Try
            For Each R As Data.DataRow In Me.GetDataTable(Cols, Filters, RowNumber, ResultsCount, SortColumns, , GroupBy).Tables(0).Rows
                Dim DO_ As New View_IMLCsBasicDataInfo
                For Each C In Cols
                    ' Each case reads the column by the name GetColumnName gives it. A column
                    ' missing from the result set therefore throws, and the whole call returns
                    ' Nothing.
                    Select Case C
                        Case EnumColumns.Lcname
                            If Not IsDBNull(R(GetColumnName(C))) Then
                                DO_.Lcname = CType(R(GetColumnName(C)), String)
                            End If

                        Case EnumColumns.Lcserial
                            If Not IsDBNull(R(GetColumnName(C))) Then
                                DO_.Lcserial = CType(R(GetColumnName(C)), Integer)
                            End If

                        Case EnumColumns.Supplierinvoiceno
                            If Not IsDBNull(R(GetColumnName(C))) Then
                                DO_.Supplierinvoiceno = CType(R(GetColumnName(C)), String)
                            End If

                        Case EnumColumns.Supplierproformano
                            If Not IsDBNull(R(GetColumnName(C))) Then
                                DO_.Supplierproformano = CType(R(GetColumnName(C)), String)
                            End If

                        Case EnumColumns.Lcremarks
                            If Not IsDBNull(R(GetColumnName(C))) Then
                                DO_.Lcremarks = CType(R(GetColumnName(C)), String)
                            End If

                        Case EnumColumns.Bank
                            If Not IsDBNull(R(GetColumnName(C))) Then
                                DO_.Bank = CType(R(GetColumnName(C)), Integer)
                            End If

                        Case EnumColumns.Estfreightdate
                            If Not IsDBNull(R(GetColumnName(C))) Then
                                DO_.Estfreightdate = CType(R(GetColumnName(C)), Integer)
                            End If

                        Case EnumColumns.Actualfreightdate
                            If Not IsDBNull(R(GetColumnName(C))) Then
                                DO_.Actualfreightdate = CType(R(GetColumnName(C)), Integer)
                            End If

                        Case EnumColumns.Blno
                            If Not IsDBNull(R(GetColumnName(C))) Then
                                DO_.Blno = CType(R(GetColumnName(C)), String)
                            End If

                        Case EnumColumns.Ffname
                            If Not IsDBNull(R(GetColumnName(C))) Then
                                DO_.Ffname = CType(R(GetColumnName(C)), String)
                            End If

                        Case EnumColumns.Sealinename
                            If Not IsDBNull(R(GetColumnName(C))) Then
                                DO_.Sealinename = CType(R(GetColumnName(C)), String)
                            End If

                        Case EnumColumns.Loadingport
                            If Not IsDBNull(R(GetColumnName(C))) Then
                                DO_.Loadingport = CType(R(GetColumnName(C)), String)
                            End If

                        Case EnumColumns.Arrivalport
                            If Not IsDBNull(R(GetColumnName(C))) Then
                                DO_.Arrivalport = CType(R(GetColumnName(C)), String)
                            End If

                        Case EnumColumns.Lccoinrate
                            If Not IsDBNull(R(GetColumnName(C))) Then
                                DO_.Lccoinrate = CType(R(GetColumnName(C)), Decimal)
                            End If

                        Case EnumColumns.Customsbroker
                            If Not IsDBNull(R(GetColumnName(C))) Then
                                DO_.Customsbroker = CType(R(GetColumnName(C)), String)
                            End If

                        Case EnumColumns.Country
                            If Not IsDBNull(R(GetColumnName(C))) Then
                                DO_.Country = CType(R(GetColumnName(C)), Integer)
                            End If

                        Case EnumColumns.Customsdocno
                            If Not IsDBNull(R(GetColumnName(C))) Then
                                DO_.Customsdocno = CType(R(GetColumnName(C)), String)
                            End If

                        Case EnumColumns.Estdeliverydate
                            If Not IsDBNull(R(GetColumnName(C))) Then
                                DO_.Estdeliverydate = CType(R(GetColumnName(C)), Integer)
                            End If

                        Case EnumColumns.Actualdeliverydate
                            If Not IsDBNull(R(GetColumnName(C))) Then
                                DO_.Actualdeliverydate = CType(R(GetColumnName(C)), Integer)
                            End If

                        Case EnumColumns.Imcontract
                            If Not IsDBNull(R(GetColumnName(C))) Then
                                DO_.Imcontract = CType(R(GetColumnName(C)), Integer)
                            End If

                        Case EnumColumns.Lcstatus
                            If Not IsDBNull(R(GetColumnName(C))) Then
                                DO_.Lcstatus = CType(R(GetColumnName(C)), Integer)
                            End If

                        Case EnumColumns.Movedate
                            If Not IsDBNull(R(GetColumnName(C))) Then
                                DO_.Movedate = CType(R(GetColumnName(C)), Integer)
                            End If

                        Case EnumColumns.Coin
                            If Not IsDBNull(R(GetColumnName(C))) Then
                                DO_.Coin = CType(R(GetColumnName(C)), Integer)
                            End If

                        Case EnumColumns.Contractremarks
                            If Not IsDBNull(R(GetColumnName(C))) Then
                                DO_.Contractremarks = CType(R(GetColumnName(C)), String)
                            End If

                        Case EnumColumns.Contractname
                            If Not IsDBNull(R(GetColumnName(C))) Then
                                DO_.Contractname = CType(R(GetColumnName(C)), String)
                            End If

                        Case EnumColumns.Contractcode
                            If Not IsDBNull(R(GetColumnName(C))) Then
                                DO_.Contractcode = CType(R(GetColumnName(C)), String)
                            End If

                        Case EnumColumns.Contractstatus
                            If Not IsDBNull(R(GetColumnName(C))) Then
                                DO_.Contractstatus = CType(R(GetColumnName(C)), Integer)
                            End If

                        Case EnumColumns.Supplier
                            If Not IsDBNull(R(GetColumnName(C))) Then
                                DO_.Supplier = CType(R(GetColumnName(C)), Integer)
                            End If

                    End Select
                Next
                DataObjs.Add(DO_)
            Next
        Catch ex As Exception
            LogError(ex, " :: View_IMLCsBasicData.GetListDataObj")
            ' Callers must check for Nothing as well as for an empty list.
            DataObjs = Nothing
        End Try

        Return DataObjs
    End Function

    ''' <summary>
    ''' Only copies the arguments into a new View_IMLCsBasicDataInfo. It does not touch the
    ''' database.
    ''' </summary>
    Public Function GetObject(Lcname As String, _
        Lcserial As Integer, _
        Supplierinvoiceno As String, _
        Supplierproformano As String, _
        Lcremarks As String, _
        Bank As Integer, _
        Estfreightdate As Integer, _
        Actualfreightdate As Integer, _
        Blno As String, _
        Ffname As String, _
        Sealinename As String, _
        Loadingport As String, _
        Arrivalport As String, _
        Lccoinrate As Decimal, _
        Customsbroker As String, _
        Country As Integer, _
        Customsdocno As String, _
        Estdeliverydate As Integer, _
        Actualdeliverydate As Integer, _
        Imcontract As Integer, _
        Lcstatus As Integer, _
        Movedate As Integer, _
        Coin As Integer, _
        Contractremarks As String, _
        Contractname As String, _
        Contractcode As String, _
        Contractstatus As Integer, _
        Supplier As Integer) As View_IMLCsBasicDataInfo

        Dim DO_ As New View_IMLCsBasicDataInfo
        With DO_
            .Lcname = Lcname
            .Lcserial = Lcserial
            .Supplierinvoiceno = Supplierinvoiceno
            .Supplierproformano = Supplierproformano
            .Lcremarks = Lcremarks
            .Bank = Bank
            .Estfreightdate = Estfreightdate
            .Actualfreightdate = Actualfreightdate
            .Blno = Blno
            .Ffname = Ffname
            .Sealinename = Sealinename
            .Loadingport = Loadingport
            .Arrivalport = Arrivalport
            .Lccoinrate = Lccoinrate
            .Customsbroker = Customsbroker
            .Country = Country
            .Customsdocno = Customsdocno
            .Estdeliverydate = Estdeliverydate
            .Actualdeliverydate = Actualdeliverydate
            .Imcontract = Imcontract
            .Lcstatus = Lcstatus
            .Movedate = Movedate
            .Coin = Coin
            .Contractremarks = Contractremarks
            .Contractname = Contractname
            .Contractcode = Contractcode
            .Contractstatus = Contractstatus
            .Supplier = Supplier

        End With
        Return DO_
    End Function

    ''' <summary>
    ''' Maps each column to the name used in the view. NoColumnName maps to "", which adds nothing
    ''' when a criterion has no column. Case Else applies only to values outside the declared
    ''' members, such as a cast integer, and returns their numeric text.
    ''' </summary>
    Public Function GetColumnName(ByVal Col As EnumColumns) As String
        Select Case Col
            Case EnumColumns.Lcname
                Return "Lcname"
            Case EnumColumns.Lcserial
                Return "Lcserial"
            Case EnumColumns.Supplierinvoiceno
                Return "Supplierinvoiceno"
            Case EnumColumns.Supplierproformano
                Return "Supplierproformano"
            Case EnumColumns.Lcremarks
                Return "Lcremarks"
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
            Case EnumColumns.Lccoinrate
                Return "Lccoinrate"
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
            Case EnumColumns.Lcstatus
                Return "Lcstatus"
            Case EnumColumns.Movedate
                Return "Movedate"
            Case EnumColumns.Coin
                Return "Coin"
            Case EnumColumns.Contractremarks
                Return "Contractremarks"
            Case EnumColumns.Contractname
                Return "Contractname"
            Case EnumColumns.Contractcode
                Return "Contractcode"
            Case EnumColumns.Contractstatus
                Return "Contractstatus"
            Case EnumColumns.Supplier
                Return "Supplier"
            Case EnumColumns.NoColumnName
                Return ""
            Case Else
                Return Col.ToString
        End Select
    End Function

    ''' <summary>
    ''' Example: Bank descending then Lcname, with RandomResults, gives " order by [Bank]
    ''' desc,[Lcname],newid()". With no sort columns and no random flag it returns "", so no ORDER
    ''' BY is added.
    ''' </summary>
    Private Function GetSortQuery(ByVal SortCols As List(Of SortColumn),
                                  Optional ByVal RandomResults As Boolean = False) As String
        Dim sbQ As New Text.StringBuilder
        With sbQ
            If Not IsNothing(SortCols) AndAlso SortCols.Count > 0 Then
                .Append(" order by ")
                For Each C In SortCols
                    .Append("[").
                        Append(GetColumnName(C.Column)).
                        Append("]").Append(IIf(C.IsDesc, " desc", "")).
                        Append(",")
                Next
                .Remove(.Length - 1, 1)
            End If

            If RandomResults Then
                ' When sort columns were written, newid() only breaks ties. On its own it shuffles
                ' the whole result.
                If sbQ.Length > 0 Then
                    .Append(",").Append("newid()")
                Else
                    .Append(" order by newid() ")
                End If
            End If
        End With
        Return sbQ.ToString
    End Function

    Private Function Getfilters(ByVal Filters As List(Of Criteria), _
                                ByRef PList As List(Of SqlClient.SqlParameter)) As String
        Dim sbQ As New Text.StringBuilder
        Dim AddCriteria As Boolean
        If Not IsNothing(Filters) Then
            With sbQ
                AddCriteria = True
                For Each C In Filters
                    AddCriteria = True
                    ' A RangeValues criterion with a disabled range is skipped entirely, joiner
                    ' and brackets included. Bracket positions on other criteria must still
                    ' balance without it.
                    If C.DataType = SoftexDAO.EnumDataType.RangeValues AndAlso Not IsNothing(C.KeyValue) Then
                        AddCriteria = CType(C.KeyValue, RangeInfo).Enable
                    End If
                    If AddCriteria Then

                        Select Case C.ConditionType
                            Case SoftexDAO.EnumCondition_And_Or.And_
                                .Append(" and ")
                            Case SoftexDAO.EnumCondition_And_Or.OR_
                                .Append(" or ")
                            Case SoftexDAO.EnumCondition_And_Or.Empty_
                        End Select

                        Select Case C.Position
                            Case SoftexDAO.EnumConditionPosition.OpenBracket
                                .Append("(")
                        End Select

                        Select Case C.Operation
                            Case SoftexDAO.EnumOperation.Contains
                                ' A Contains criterion is written as a function call: the
                                ' operation text from GetOperation, then "(column, value)". The
                                ' closing parenthesis comes after the value.
                                .Append(GetOperation(C.Operation)).Append("(")
                        End Select

                        Select Case C.ColName
                            Case EnumColumns.NoColumnName
                            ' NoColumnName writes no column. This lets a criterion carry only a
                            ' joiner, a bracket or a value.
                            Case Else : .Append(GetColumnName(C.ColName))
                        End Select

                        Select Case C.Operation
                            Case SoftexDAO.EnumOperation.Contains
                                .Append(", ")
                            ' NO_Operation writes nothing between the column and the value.
                            Case SoftexDAO.EnumOperation.NO_Operation
                            Case Else
                                .Append(GetOperation(C.Operation))
                        End Select
                        Select Case C.DataType
                            Case SoftexDAO.EnumDataType.Txt
                                Select Case C.Operation
                                    Case SoftexDAO.EnumOperation.Contains
                                        ' Txt parameters are named by AddFilterParameter and numbered
                                        ' by their place in PList, so a query may carry several
                                        ' Txt criteria on one column.
                                        .Append(AddFilterParameter(GetSearchQuery(C.KeyValue.ToString, C.ContainsType), PList))
                                    Case Else
                                        .Append(AddFilterParameter(C.KeyValue.ToString, PList))
                                End Select
                            Case SoftexDAO.EnumDataType.ListOfInteger
                                .Append(GetSerialsStrFromList(C.KeyValue))
                            Case SoftexDAO.EnumDataType.Int
                                ' The integer is placed straight into the SQL text, not into a
                                ' parameter. CInt throws if KeyValue cannot be converted.
                                .Append(CInt(C.KeyValue))
                            Case SoftexDAO.EnumDataType.RangeValues
                                If AddCriteria Then
                                    With CType(C.KeyValue, RangeInfo)
                                        ' A range becomes two parameters joined with And, such as
                                        ' "@f0 And @f1". It is meant to follow an operation like
                                        ' BETWEEN from GetOperation.
                                        sbQ.Append(AddFilterParameter(.FromValue, PList)).Append(" And ").Append(AddFilterParameter(.ToValue, PList))
                                    End With
                                End If
                            Case SoftexDAO.EnumDataType.No_DATA 'do_nothing
                            Case Else
                                .Append(AddFilterParameter(C.KeyValue, PList))
                        End Select

                        Select Case C.Operation
                            Case SoftexDAO.EnumOperation.Contains
                                .Append(")")
                        End Select
                        '' Append CloseBracket
                        Select Case C.Position
                            Case SoftexDAO.EnumConditionPosition.CloseBracket
                                .Append(")")
                        End Select
                    End If
                Next
            End With
        End If
        Return sbQ.ToString
    End Function

    ''' <summary>
    ''' The parameter's SqlDbType is taken from the type SqlParameter infers for the value. A
    ''' Nothing value is sent as DBNull. The new name is returned, ready to be placed in the SQL
    ''' text.
    ''' </summary>
    Private Function AddFilterParameter(ByVal Value As Object,
                                        ByRef PList As List(Of SqlClient.SqlParameter)) As String
        ' Names run @f0, @f1 and so on from the list size, so each call yields a new name as long
        ' as parameters are only appended.
        Dim Name As String = "@f" & PList.Count
        Dim P As New SqlClient.SqlParameter(Name, SqlDbType.Variant)
        P.Value = If(Value, DBNull.Value)
        ' A throwaway SqlParameter built from the name and value lets SqlClient infer the type,
        ' for example NVarChar for a String or Int for an Integer. That type then replaces Variant
        ' on the parameter that is kept.
        P.SqlDbType = New SqlClient.SqlParameter(Name, If(Value, DBNull.Value)).SqlDbType
        PList.Add(P)
        Return Name
    End Function

    ''' <summary>
    ''' Turns free text into a search condition string that is passed on as a single parameter
    ''' value. Runs of spaces are collapsed by splitting, and an empty or all-space string returns
    ''' "".
    ''' </summary>
    Private Function GetSearchQuery(ByVal Str As String,
                            Optional ByVal ContainsType As SoftexDAO.EnumCondition_And_Or = SoftexDAO.EnumCondition_And_Or.And_) As String
        Dim sbQ As New Text.StringBuilder
        Dim arr = Str.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        Dim i As Integer = 0
        Dim IsContext As Boolean = False
        With sbQ
            For i = 0 To arr.Length - 1
                If i <> 0 Then
                    If IsContext Then
                        ' Inside a phrase, words are joined with near. A word that is only a quote
                        ' mark gets no near before or after it, because it is part of the phrase
                        ' wrapper.
                        If arr(i - 1) <> """" And arr(i) <> """" Then
                            .Append(" near ")
                        End If
                    Else
                        Select Case ContainsType
                            Case SoftexDAO.EnumCondition_And_Or.And_
                                .Append(" And ")
                            Case SoftexDAO.EnumCondition_And_Or.OR_
                                .Append(" Or ")
                            ' Any other ContainsType, such as Empty_, writes no joiner, so the
                            ' words are appended back to back.
                            Case Else

                        End Select
                    End If
                End If

                ' A word holding an odd number of quotes toggles phrase mode after its joiner has
                ' been written.
                ' The word that opens a phrase is joined with And/Or, and the words after it with
                ' near. Example: red "big car" with And gives red And "big near car".
                If (arr(i).Length - arr(i).Replace("""", "").Length) Mod 2 = 1 Then
                    If IsContext Then
                        IsContext = False
                    Else
                        IsContext = True
                    End If
                End If
                sbQ.Append(arr(i))
            Next
        End With
        Return sbQ.ToString
    End Function

    ''' <summary>
    ''' Removes the listed short words, each single letter and each single digit, regardless of
    ''' case, then collapses whitespace and trims. Example: "The big car 5" gives "big car".
    ''' </summary>
    Public Function StripNoiseWords(ByVal s As String) As String
        Dim noisewords = "\s?\b(?:about|1|after|2|all|also|3|an|4|and|5|another|6|any|7|are|8|" & _
                "as|9|at|0|be|$|because|been|before|being|between|both|but|by|came|can|" & _
                "come|could|did|do|does|each|else|for|from|get|got|has|had|he|have|her|" & _
                "here|him|himself|his|how|if|in|into|is|it|its|just|like|make|many|me|" & _
                "might|more|most|much|must|my|never|no|now|of|on|only|or|other|our|out|" & _
                "over|re|said|same|see|should|since|so|some|still|such|take|than|that|the|" & _
                "their|them|then|there|these|they|this|those|through|to|too|under|up|use|" & _
                "very|want|was|way|we|well|were|what|when|where|which|while|who|will|with|" & _
                "would|you|your|a|b|c|d|e|f|g|h|i|j|k|l|m|n|o|p|q|r|s|t|u|v|w|x|y|z)\b\s?"

        ' Each match takes up to one space on each side and is replaced by a single space. This
        ' keeps neighbouring words apart, and the next step collapses any doubled spaces.
        Dim tmp As String = System.Text.RegularExpressions.Regex.Replace(s, noisewords, " ", _
                    RegexOptions.IgnoreCase)
        tmp = System.Text.RegularExpressions.Regex.Replace(tmp, "\s+", " ")
        Return tmp.Trim()
    End Function

#Region "IDisposable Support"
    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' disposedValue makes repeated Dispose calls harmless. The disposing flag is not
        ' consulted.
        If Not Me.disposedValue Then
            DataObj = Nothing
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        ' Tells the garbage collector not to run a finalizer for this instance.
        GC.SuppressFinalize(Me)
    End Sub
#End Region

    ''' <summary>
    ''' Holds one row of the view. String fields start as "" and numeric fields as 0, so a DBNull or
    ''' an unrequested column leaves those defaults.
    ''' </summary>
    Public Class View_IMLCsBasicDataInfo
        Public Lcname As String = ""
        Public Lcserial As Integer
        Public Supplierinvoiceno As String = ""
        Public Supplierproformano As String = ""
        Public Lcremarks As String = ""
        Public Bank As Integer
        Public Estfreightdate As Integer
        Public Actualfreightdate As Integer
        Public Blno As String = ""
        Public Ffname As String = ""
        Public Sealinename As String = ""
        Public Loadingport As String = ""
        Public Arrivalport As String = ""
        Public Lccoinrate As Decimal
        Public Customsbroker As String = ""
        Public Country As Integer
        Public Customsdocno As String = ""
        Public Estdeliverydate As Integer
        Public Actualdeliverydate As Integer
        Public Imcontract As Integer
        Public Lcstatus As Integer
        Public Movedate As Integer
        Public Coin As Integer
        Public Contractremarks As String = ""
        Public Contractname As String = ""
        Public Contractcode As String = ""
        Public Contractstatus As Integer
        Public Supplier As Integer

    End Class

    ''' <summary>
    ''' Error_ is fixed at 0, and Success follows as 1.
    ''' </summary>
    Enum EnumDeleteView_IMLCsBasicData
        Error_ = 0
        Success
    End Enum

    ''' <summary>
    ''' GetColumnName and GetListDataObj both switch on these members, so a new column must be added
    ''' in all three places. NoColumnName marks criteria that write no column.
    ''' </summary>
    Enum EnumColumns
        Lcname
        Lcserial
        Supplierinvoiceno
        Supplierproformano
        Lcremarks
        Bank
        Estfreightdate
        Actualfreightdate
        Blno
        Ffname
        Sealinename
        Loadingport
        Arrivalport
        Lccoinrate
        Customsbroker
        Country
        Customsdocno
        Estdeliverydate
        Actualdeliverydate
        Imcontract
        Lcstatus
        Movedate
        Coin
        Contractremarks
        Contractname
        Contractcode
        Contractstatus
        Supplier
        NoColumnName
    End Enum

    ''' <summary>
    ''' Each field set to Nothing starts at its enum's zero value. The full constructor instead
    ''' defaults to an And_ joiner, no brackets and an And_ search joiner.
    ''' </summary>
    Class Criteria
        Public ColName As EnumColumns = Nothing
        Public DataType As EnumDataType = Nothing
        ''' <summary>
        ''' KeyValue is an untyped Object. Getfilters casts it according to DataType, for example to
        ''' RangeInfo for RangeValues or with CInt for Int.
        ''' </summary>
        Public KeyValue = New Object
        Public Operation As EnumOperation = Nothing
        Public ConditionType As EnumCondition_And_Or = Nothing
        Public Position As EnumConditionPosition = Nothing
        ''' <summary>
        ''' Used only for Contains on Txt values. It picks the And or Or placed between words
        ''' outside a quoted phrase in GetSearchQuery.
        ''' </summary>
        Public ContainsType As EnumCondition_And_Or

        Public Sub New()

        End Sub

        Public Sub New(ByVal Column As EnumColumns,
                       ByVal DataType_ As EnumDataType,
                       ByVal Value As Object,
                       ByVal Operation_ As EnumOperation,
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
    ''' One entry in GetSortQuery's ORDER BY list. The column is bracketed and gets " desc" when
    ''' IsDesc is set.
    ''' </summary>
    Class SortColumn
        Public Column As EnumColumns = Nothing
        Public IsDesc As Boolean = False
        Public Sub New(ByVal Col As EnumColumns, Optional ByVal IsDescending As Boolean = False)
            Column = Col
            IsDesc = IsDescending
        End Sub
    End Class

End Class
