' Reads and writes rows of the Safemoves table in SQL Server through ADO.NET, mapping each row to
' a safemoveInfo object with one field per column. Queries are built as text: GetColumnName turns
' EnumColumns members into column names, Getfilters turns Criteria objects into a where clause and
' fills a parameter list through AddFilterParameter, and GetSortQuery adds ordering. GetDataTable
' runs that text, optionally paged with a total count, and GetListDataObj and ToString_Details
' build on it. The per-column indexed properties share one cached record, DataObj, which LoadItem
' fills, and each setter writes a single column either on its own connection or inside a
' transaction the caller supplies.
Imports System.Data.SqlClient
Imports System.Text
Imports System.Text.RegularExpressions
Imports SoftexEngine

''' <summary>
''' Each instance holds at most one cached record, DataObj, and keeps no connection open between
''' calls. Every method creates its own connection when it runs, unless it is given a transaction,
''' in which case it uses that transaction's connection and leaves it open.
''' </summary>
Public Class SafeMoves_DAO
    Inherits SoftexDAO
    Implements IDisposable
 
#Region "Structs"
    ''' <summary>
    ''' Has one member per column of the table, in the same order as the safemoveInfo fields.
    ''' GetColumnName maps each member to its column name, which here is the member name itself.
    ''' NoColumnName maps to an empty string, and Getfilters writes no column for it, so such a
    ''' filter carries only an operation and a value.
    ''' </summary>
    Public Enum EnumColumns
        Movedate
        Serial
        Safe
        Qtyin
        Qtyout
        Scode
        Movetext
        Flag
        Movecode
        Sidecode
        Code
        Check
        Bankmove
        Sidename
        Pos
        Adjustment
        Servernow
        Cc
        Coin
        Groupkey
        Coinrate
        Collector
        PaidToPersonName
        PaidToIDNo
        NoColumnName
    End Enum

    ''' <summary>
    ''' The explicit values fix Error_ at 0 and Success at 1, so a result of this type can be
    ''' compared with or stored as those integers.
    ''' </summary>
    Public Enum EnumDeleteSafemove
        Error_ = 0
        Success = 1
    End Enum

    ''' <summary>
    ''' Plain holder for one row. Number fields start at zero and text fields start as an empty
    ''' string, so a column that was NULL, or that GetListDataObj did not select, reads as 0 or ""
    ''' rather than failing. Servernow keeps the default Date value in that case.
    ''' </summary>
    Public Class safemoveInfo
        ''' <summary>
        ''' The move date is stored as an integer, not as a Date. ToString_Details converts it with
        ''' getdate before printing it.
        ''' </summary>
        Public Movedate As Int32
        ''' <summary>
        ''' Key of the row. LoadItem sets it from its argument only when a row is found, so an
        ''' object for a missing row keeps 0 here. The cache checks in the getters then never match
        ''' a real serial, and the next getter loads the record again.
        ''' </summary>
        Public Serial As Int32
        Public Safe As Int32
        ''' <summary>
        ''' ToString_Details treats a record with a nonzero Qtyin as money coming in and any other
        ''' record as money going out. It prints Qtyin + Qtyout as the amount.
        ''' </summary>
        Public Qtyin As Decimal
        Public Qtyout As Decimal
        ''' <summary>
        ''' ToString_Details passes this value with GetsoftUsersTbl to GetDataBySerial to print the
        ''' created-by name.
        ''' </summary>
        Public Scode As Int32
        Public Movetext As String = ""
        Public Flag As Int32
        Public Movecode As Int32
        Public Sidecode As Int32
        Public Code As Int32
        Public Check As Int32
        Public Bankmove As Int32
        Public Sidename As String = ""
        Public Pos As Int32
        Public Adjustment As Int32
        Public Servernow As Date
        Public Cc As Int32
        ''' <summary>
        ''' Zero is printed by ToString_Details as LocalCoinName. Any other value is named through
        ''' SharedFunctions.GetCoinName and shown together with Coinrate.
        ''' </summary>
        Public Coin As Int32
        Public Groupkey As Int32
        Public Coinrate As Decimal
        Public Collector As Int32
        Public PaidToPersonName As String = ""
        Public PaidToIDNo As String = ""
    End Class

    'Criteria of where clause
    Public Class Criteria
        ''' <summary>
        ''' One filter term. Getfilters writes its parts in a fixed order: the connector from
        ''' ConditionType, an open bracket from Position, the column from ColName, the operator from
        ''' Operation, the value as DataType directs, and then any closing bracket.
        ''' </summary>
        Public ColName As EnumColumns
        Public DataType As EnumDataType
        ''' <summary>
        ''' Its runtime type must match DataType: a RangeInfo for RangeValues, a List(Of Integer)
        ''' for ListOfInteger, and something CInt accepts for Int. The casts in Getfilters throw
        ''' otherwise.
        ''' </summary>
        Public KeyValue As Object = New Object
        Public Operation As EnumOperation
        ''' <summary>
        ''' And_ and OR_ put and or or before the term, and Empty_ adds nothing. The where clause
        ''' already starts with Serial&lt;&gt;0, so the first term normally needs And_ or OR_ to
        ''' join onto it.
        ''' </summary>
        Public ConditionType As EnumCondition_And_Or
        ''' <summary>
        ''' Only OpenBracket and CloseBracket are acted on; NoBrackets and any other value add
        ''' nothing. An open bracket goes after the connector, and a close bracket goes after the
        ''' value.
        ''' </summary>
        Public Position As EnumConditionPosition
        ''' <summary>
        ''' Read only for a Txt filter whose Operation is Contains. It chooses And or Or as the word
        ''' joining the searched words in GetSearchQuery.
        ''' </summary>
        Public ContainsType As EnumCondition_And_Or
        ''' <summary>
        ''' empty constructor
        ''' </summary>
        Public Sub New()

        End Sub

        ''' <summary>
        ''' constructor
        ''' </summary>
        Public Sub New(ByVal Column As EnumColumns, ByVal DataType_ As SoftexDAO.EnumDataType, ByVal Value As Object, ByVal Operation_ As SoftexDAO.EnumOperation, Optional ByVal CondType As EnumCondition_And_Or = EnumCondition_And_Or.And_, Optional ConditionPosition As EnumConditionPosition = EnumConditionPosition.NoBrackets, Optional ContainsSearchType As EnumCondition_And_Or = EnumCondition_And_Or.And_)
            ' Only Column, DataType, Value and Operation are required. The defaults join the term
            ' with and, add no brackets, and combine searched words with And.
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
    ''' One ordering term for GetSortQuery. The column name is written in square brackets, IsDesc
    ''' adds desc, and the constructor defaults to ascending order.
    ''' </summary>
    Public Class SortColumn
        Public Column As EnumColumns
        Public IsDesc As Boolean = False

        Public Sub New(ByVal Col As EnumColumns, Optional ByVal IsDescending As Boolean = False)
            Column = Col
            IsDesc = IsDescending
        End Sub
    End Class
#End Region

#Region "Constructor"
    ''' <summary>
    ''' Passes the connection string and the database name on to SoftexDAO. No connection is opened
    ''' here; each query opens its own connection when it runs.
    ''' </summary>
    Sub New(ByVal _ConStr As String, ByVal _DBName As String)
        MyBase.New(_ConStr, _DBName)
    End Sub

#End Region

#Region "Load"

    ''' <summary>
    ''' Load Item By Serial all columns
    ''' </summary>
    Public Function LoadItem(ByVal Serial As Int32, Optional ByVal UpdateInternalObj As Boolean = True) As safemoveInfo
        ' Reads the row with select * and fetches each column by name. Every column the code below
        ' asks for must therefore exist in the table, or the lookup throws and the catch returns
        ' Nothing.
        Dim Ret As New safemoveInfo
        Using Con As New SqlConnection(ConStr)
            ' Serial is sent as a parameter and the column name comes from GetColumnName, so the
            ' statement reads select * from [Safemoves] where [Serial]=@Serial.
            Using cmd As New SqlClient.SqlCommand("select * from [Safemoves] where [" & GetColumnName(EnumColumns.Serial) & "]=@Serial", Con)
                cmd.Parameters.AddWithValue("@Serial", Serial)
                Try
                    Con.Open()
                    Dim dr As SqlDataReader = cmd.ExecuteReader
                    ' Only the first row is read, since Serial is the key and at most one row is
                    ' expected. When no row comes back, the method returns an object whose fields
                    ' are all defaults, Serial included.
                    If dr.Read Then
                        ' Serial is taken from the argument, not from the row, and only inside
                        ' this branch. That is why a missing row leaves Serial at 0.
                        Ret.Serial = Serial

                        ' Each column is copied only when it is not DBNull, so a NULL leaves the
                        ' field at its default from safemoveInfo. CInt, CDec, CStr and CDate throw
                        ' on a value they cannot convert, and the catch turns that into a Nothing
                        ' result.
                        If Not IsDBNull(dr(GetColumnName(EnumColumns.Movedate))) Then
                            Ret.Movedate = CInt(dr(GetColumnName(EnumColumns.Movedate)))
                        End If

                        If Not IsDBNull(dr(GetColumnName(EnumColumns.Safe))) Then
                            Ret.Safe = CInt(dr(GetColumnName(EnumColumns.Safe)))
                        End If

                        If Not IsDBNull(dr(GetColumnName(EnumColumns.Qtyin))) Then
                            Ret.Qtyin = CDec(dr(GetColumnName(EnumColumns.Qtyin)))
                        End If

                        If Not IsDBNull(dr(GetColumnName(EnumColumns.Qtyout))) Then
                            Ret.Qtyout = CDec(dr(GetColumnName(EnumColumns.Qtyout)))
                        End If

                        If Not IsDBNull(dr(GetColumnName(EnumColumns.Scode))) Then
                            Ret.Scode = CInt(dr(GetColumnName(EnumColumns.Scode)))
                        End If

                        If Not IsDBNull(dr(GetColumnName(EnumColumns.Movetext))) Then
                            Ret.Movetext = CStr(dr(GetColumnName(EnumColumns.Movetext)))
                        End If

                        If Not IsDBNull(dr(GetColumnName(EnumColumns.Flag))) Then
                            Ret.Flag = CInt(dr(GetColumnName(EnumColumns.Flag)))
                        End If

                        If Not IsDBNull(dr(GetColumnName(EnumColumns.Movecode))) Then
                            Ret.Movecode = CInt(dr(GetColumnName(EnumColumns.Movecode)))
                        End If

                        If Not IsDBNull(dr(GetColumnName(EnumColumns.Sidecode))) Then
                            Ret.Sidecode = CInt(dr(GetColumnName(EnumColumns.Sidecode)))
                        End If

                        If Not IsDBNull(dr(GetColumnName(EnumColumns.Code))) Then
                            Ret.Code = CInt(dr(GetColumnName(EnumColumns.Code)))
                        End If

                        If Not IsDBNull(dr(GetColumnName(EnumColumns.Check))) Then
                            Ret.Check = CInt(dr(GetColumnName(EnumColumns.Check)))
                        End If

                        If Not IsDBNull(dr(GetColumnName(EnumColumns.Bankmove))) Then
                            Ret.Bankmove = CInt(dr(GetColumnName(EnumColumns.Bankmove)))
                        End If

                        If Not IsDBNull(dr(GetColumnName(EnumColumns.Sidename))) Then
                            Ret.Sidename = CStr(dr(GetColumnName(EnumColumns.Sidename)))
                        End If

                        If Not IsDBNull(dr(GetColumnName(EnumColumns.Pos))) Then
                            Ret.Pos = CInt(dr(GetColumnName(EnumColumns.Pos)))
                        End If

                        If Not IsDBNull(dr(GetColumnName(EnumColumns.Adjustment))) Then
                            Ret.Adjustment = CInt(dr(GetColumnName(EnumColumns.Adjustment)))
                        End If

                        If Not IsDBNull(dr(GetColumnName(EnumColumns.Servernow))) Then
                            Ret.Servernow = CDate(dr(GetColumnName(EnumColumns.Servernow)))
                        End If

                        If Not IsDBNull(dr(GetColumnName(EnumColumns.Cc))) Then
                            Ret.Cc = CInt(dr(GetColumnName(EnumColumns.Cc)))
                        End If

                        If Not IsDBNull(dr(GetColumnName(EnumColumns.Coin))) Then
                            Ret.Coin = CInt(dr(GetColumnName(EnumColumns.Coin)))
                        End If

                        If Not IsDBNull(dr(GetColumnName(EnumColumns.Groupkey))) Then
                            Ret.Groupkey = CInt(dr(GetColumnName(EnumColumns.Groupkey)))
                        End If

                        If Not IsDBNull(dr(GetColumnName(EnumColumns.Coinrate))) Then
                            Ret.Coinrate = CDec(dr(GetColumnName(EnumColumns.Coinrate)))
                        End If

                        If Not IsDBNull(dr(GetColumnName(EnumColumns.Collector))) Then
                            Ret.Collector = CInt(dr(GetColumnName(EnumColumns.Collector)))
                        End If

                        If Not IsDBNull(dr(GetColumnName(EnumColumns.PaidToPersonName))) Then
                            Ret.PaidToPersonName = CStr(dr(GetColumnName(EnumColumns.PaidToPersonName)))
                        End If

                        If Not IsDBNull(dr(GetColumnName(EnumColumns.PaidToIDNo))) Then
                            Ret.PaidToIDNo = CStr(dr(GetColumnName(EnumColumns.PaidToIDNo)))
                        End If

                    End If
                    ' The reader is closed before the connection. The Using blocks still dispose
                    ' the command and the connection when the catch runs instead.
                    dr.Close()
                    dr = Nothing
                    Con.Close()
                Catch ex As Exception
                    ' The failure is logged and turned into a Nothing result instead of being
                    ' rethrown. Callers other than the property getters must therefore check for
                    ' Nothing themselves.
                    LogError(ex, " :: Safemoves.LoadItem")
                    Ret = Nothing
                End Try
            End Using
        End Using

        ' With UpdateInternalObj set, the result replaces the cache even when it is Nothing or an
        ' empty object for a missing row. A failed or empty load therefore also drops whatever
        ' record was cached before.
        If UpdateInternalObj Then
            DataObj = Ret
        End If

        Return Ret
    End Function


    ''' <summary>
    ''' Get formatted string with Safe move details for using in listing
    ''' </summary>
    Default Public ReadOnly Property ToString_Details(ByVal _SafeMove_Serial As Integer) As String
        Get
            ' As the Default property, it lets callers write dao(serial) to get this text. It
            ' loads only the twelve listed columns through GetListDataObj and neither reads nor
            ' changes the DataObj cache.
            Dim strBuilder As New System.Text.StringBuilder("")
            'Fields to be returned
            Dim cols As New List(Of EnumColumns)
            cols.Add(EnumColumns.Serial)
            cols.Add(EnumColumns.Code)
            cols.Add(EnumColumns.Coin)
            cols.Add(EnumColumns.Coinrate)
            cols.Add(EnumColumns.Qtyin)
            cols.Add(EnumColumns.Qtyout)
            cols.Add(EnumColumns.Movedate)
            cols.Add(EnumColumns.Movetext)
            cols.Add(EnumColumns.Sidename)
            cols.Add(EnumColumns.Safe)
            cols.Add(EnumColumns.Scode)
            cols.Add(EnumColumns.Servernow)

            'Filters
            Dim filters As New List(Of Criteria)
            ' A single Int filter on Serial, written into the SQL as digits. Together with the
            ' fixed Serial<>0 term it gives a where clause with one and term comparing Serial with
            ' the number.
            filters.Add(New Criteria(EnumColumns.Serial, EnumDataType.Int, _SafeMove_Serial, EnumOperation.Equal))

            ' The call leaves RowNumber, top, sort and grouping at their defaults, so the query is
            ' a plain unpaged select of the twelve columns.
            Dim reslt As List(Of safemoveInfo) = GetListDataObj(cols, filters)

            ' Any count other than exactly one row, including zero rows for an unknown serial or
            ' for serial 0, which the where clause always excludes, ends in the exception below
            ' instead of an empty text.
            If reslt.Count = 1 Then
                With reslt.Item(0)
                    ' A nonzero Qtyin marks a cash-in voucher. Everything else, including a record
                    ' where both amounts are zero, is labelled cash-out. The voucher number
                    ' printed is Code, not Serial.
                    If .Qtyin <> 0 Then
                        strBuilder.Append(MC_SharedTranslation.MC_Translation.CashVouchers.CashInVoucher_Name).Append(": ").Append(.Code)
                    Else
                        strBuilder.Append(MC_SharedTranslation.MC_Translation.CashVouchers.CashOutVoucher_Name).Append(": ").Append(.Code)
                    End If

                    ' getdate converts the integer Movedate into a date, which is printed in the
                    ' current culture's short date format.
                    strBuilder.Append(Environment.NewLine).Append(MC_SharedTranslation.MC_Translation.Fields_Common_use.DateField).Append(": ").Append(getdate(.Movedate).ToShortDateString)
                    ' The line for the safe has no label. It holds only the text that
                    ' GetDataBySerial returns for the safe serial and the name column of
                    ' GetSafesTbl.
                    strBuilder.Append(Environment.NewLine).Append(GetDataBySerial(.Safe, GetSafesTbl, "name"))
                    strBuilder.Append(Environment.NewLine).Append(MC_SharedTranslation.MC_Translation.Fields_Common_use.Accountname).Append(": ").Append(.Sidename)
                    strBuilder.Append(Environment.NewLine).Append(MC_SharedTranslation.MC_Translation.Fields_Common_use.Description).Append(": ").Append(.Movetext)
                    ' The amount printed is Qtyin + Qtyout, which equals the nonzero side when the
                    ' other side is zero. Format #,0.00 gives two decimals and the current
                    ' culture's group separators; for example 1234.5 prints as 1,234.50 under an
                    ' English culture.
                    strBuilder.Append(Environment.NewLine).Append(Environment.NewLine).Append(MC_SharedTranslation.MC_Translation.Fields_Common_use.Amount).Append(": ").Append((.Qtyin + .Qtyout).ToString("#,0.00"))
                    ' Coin 0 is shown with LocalCoinName and no rate line. Any other coin is shown
                    ' by name, and its Coinrate follows on a separate line in the same #,0.00
                    ' format.
                    If .Coin = 0 Then
                        strBuilder.Append(" ").Append(LocalCoinName)
                    Else
                        strBuilder.Append(" ").Append(SharedFunctions.GetCoinName(.Coin))
                        strBuilder.Append(Environment.NewLine).Append(MC_SharedTranslation.MC_Translation.Fields_Common_use.CoinRate).Append(": ").Append(.Coinrate.ToString("#,0.00"))
                    End If

                    ' Scode is looked up in the users table to give the created-by name, which is
                    ' followed by a separator and Servernow converted to text in the current
                    ' culture's default format.
                    strBuilder.Append(Environment.NewLine).Append(Environment.NewLine).Append(MC_SharedTranslation.MC_Translation.Fields_Common_use.CreatedBy).Append(GetDataBySerial(.Scode, GetsoftUsersTbl, "name")).Append(" | ").Append(.Servernow)
                    ' The last line shows Serial as the internal code. The heading line shows Code
                    ' instead.
                    strBuilder.Append(Environment.NewLine).Append(Environment.NewLine).Append("Internal Code:").Append(.Serial)
                End With
            Else
                ' The message includes the serial, so the log or the caller can tell which record
                ' failed to load.
                Throw New Exception("Unable to Load SafeMoveRecord with Serial: " & _SafeMove_Serial & " @@ SafeMoves_Dao.ToString_Details")
            End If

            Return strBuilder.ToString
        End Get
    End Property

    ''' <summary>
    ''' Get a listing of Safemoves
    ''' </summary>
    Public Function GetDataTable(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), Optional ByVal RowNumber As RangeInfo = Nothing, Optional ByVal ResultsCount As Integer = 0, Optional ByVal SortColumns As List(Of SortColumn) = Nothing, Optional ByVal RandomResults As Boolean = False, Optional ByVal GroupBy As List(Of EnumColumns) = Nothing, Optional ByRef DBTrans As SqlClient.SqlTransaction = Nothing) As DataSet
        ' Builds one SQL batch in Sql and collects values in PList as Getfilters runs. Both are
        ' handed to the command afterwards, so the filter text and its parameters are produced
        ' together and must stay in step.
        Dim Sql As New StringBuilder
        Dim PList As New List(Of SqlParameter)

        'Check RowNumber
        Dim IsPaging As Boolean = False
        ' Paging applies only when a RangeInfo is given and its Enable flag is set. Otherwise only
        ' ResultsCount limits the rows, through top.
        If Not IsNothing(RowNumber) Then
            If RowNumber.Enable = True Then
                IsPaging = True
            End If
        End If

        'Results Selected Columns
        With Sql
            ' A paged query wraps the select in a common table expression named tbl, so an outer
            ' select can filter on the computed row number.
            If IsPaging Then
                .Append("with tbl as (select ")
            Else
                .Append("select ")
                ' In the unpaged form top goes right after select; with paging it moves to the
                ' outer select below. A count of zero or less means no limit.
                If ResultsCount > 0 Then
                    .Append(" top ").Append(ResultsCount).Append(" ")
                End If
            End If

            ' Each selected column is followed by a comma. With paging that comma separates the
            ' last column from Row_number; without paging the last comma is removed further down.
            ' The method expects Cols to hold at least one column.
            For Each col In Cols
                .Append(GetColumnName(col)).Append(",")
            Next

            If IsPaging Then
                ' Row_number needs an order by of its own. When sort columns are given, the text
                ' from GetSortQuery is reused with its leading order by removed, so sorting on
                ' Movedate descending gives over ( order by [Movedate] desc).
                .Append("Row_number() over ( order by ")
                Dim IsFound As Boolean = True
                If Not IsNothing(SortColumns) Then
                    If SortColumns.Count > 0 Then
                        ' With RandomResults, GetSortQuery appends newid() after the sort columns.
                        ' Rows with equal sort keys are then numbered in random order.
                        .Append(GetSortQuery(SortColumns, RandomResults).Substring(" order by ".Length))
                    Else
                        IsFound = False
                    End If
                Else
                    IsFound = False
                End If

                ' With no sort columns the numbering falls back to the serial column. EnumColumns
                ' has a Serial member, so this search always finds it. Cols(0) is reached only when
                ' a group by leaves serial out, and in that case Cols must not be empty.
                If Not IsFound Then
                    Dim Names() As String = [Enum].GetNames(GetType(EnumColumns))
                    For i As Integer = 0 To Names.Length - 1
                        ' Without grouping, serial can always be used for the fallback order. With
                        ' a group by, serial is used only when it is one of the grouped columns,
                        ' because a column that is neither grouped nor aggregated cannot appear in
                        ' the ordering.
                        If Names(i).ToLower = "serial" AndAlso (IsNothing(GroupBy) OrElse GroupBy.Count = 0 OrElse GroupBy.Contains(EnumColumns.Serial)) Then
                            .Append("serial")
                            IsFound = True
                            Exit For
                        End If
                    Next
                    If Not IsFound Then
                        .Append(GetColumnName(Cols(0)))
                    End If
                End If
                ' The number column is named RowNumber. The outer select filters and orders on
                ' that name, and it also appears as an extra column in the first result table.
                .Append(") as '" & "RowNumber" & "'")
            Else
                ' Removes the comma after the last column in the unpaged form; for example select
                ' Serial,Qtyin, becomes select Serial,Qtyin.
                .Remove(.Length - 1, 1)
            End If

            'table and filters
            .Append(" From [" & "safemoves" & "] where ").Append(GetColumnName(EnumColumns.Serial)).Append("<>0 ")

            'Filters
            .Append(Getfilters(Filters, PList))

            'Group By
            If Not IsNothing(GroupBy) Then
                ' Group by columns are written without brackets, separated by commas. Once a group
                ' by is present, every selected column must be grouped or aggregated, or the
                ' server rejects the query.
                If GroupBy.Count > 0 Then
                    .Append(" Group by ")
                    For Each col In GroupBy
                        .Append(GetColumnName(col)).Append(",")
                    Next
                    .Remove(.Length - 1, 1)
                End If
            End If

            ' An unpaged query ends with the sort text, which may be empty or may be only a random
            ' order. A paged query does not repeat SortColumns here, because the order already
            ' went into Row_number.
            If Not IsPaging Then
                'Sort
                .Append(GetSortQuery(SortColumns, RandomResults))
            Else
                ' This closes tbl and starts the outer select. The text up to this point is saved
                ' before top is added, so it can be reused for the count query.
                .Append(")")
                .Append("select ")
                Dim strUpperQuery As String = .ToString
                ' In the paged form top is applied after the range filter. A range of 1 to 10
                ' combined with a count of 5 returns the rows numbered 1 to 5.
                If ResultsCount > 0 Then
                    .Append(" top ").Append(ResultsCount)
                End If
                .Append(" * from tbl")
                If RowNumber.Enable Then
                    ' FromValue and ToValue go through CInt and are written as digits. Between
                    ' includes both ends, so a range of 11 to 20 returns ten rows, the second page
                    ' of ten.
                    .Append(" where RowNumber between ").Append(CInt(RowNumber.FromValue)).Append(" and ").Append(CInt(RowNumber.ToValue))
                End If
                .Append(" order by RowNumber")

                ' With paging this is the text actually sent for columns Serial and Qtyin, no sort
                ' and range 1 to 10: "with tbl as (select Serial,Qtyin,Row_number() over ( order
                ' by serial) as 'RowNumber' From [safemoves] where Serial<>0 )select  * from tbl
                ' where RowNumber between 1 and 10 order by RowNumber;with tbl as (select ... )select  count(*) as
                ' RowsCount from tbl". The count is taken before paging and before TOP.
                .Append(";").Append(strUpperQuery).Append(" count(*) as RowsCount from tbl")
                strUpperQuery = Nothing
            End If
        End With

        ' The DataSet is named D, and after filling, its tables are renamed d0, d1 and so on. A
        ' paged call gives d0 with the rows and d1 with one row holding RowsCount.
        Dim Ret As New DataSet("D")

        Dim Con As SqlClient.SqlConnection = Nothing
        ' Without a transaction a new, unopened connection is created, and SqlDataAdapter.Fill
        ' opens a closed connection itself and closes it again afterwards. With a transaction,
        ' that transaction's connection is used as it is and stays open for the caller.
        If IsNothing(DBTrans) Then
            Con = New SqlClient.SqlConnection(ConStr)
        Else
            Con = DBTrans.Connection
        End If

        Using cmd As New SqlCommand(Sql.ToString, Con)
            With Sql
                ' The command now holds its own copy of the text, so the builder is emptied and
                ' its capacity released.
                .Remove(0, .Length)
                .Capacity = 0
            End With

            'Adding Parameters 
            If PList.Count > 0 Then
                ' Each parameter is moved into this command's collection. AddFilterParameter
                ' created these SqlParameter objects fresh for this call, and a parameter can
                ' belong to only one collection at a time.
                For Each param As SqlParameter In PList
                    cmd.Parameters.Add(param)
                Next
                PList.Clear()
            End If
            PList = Nothing

            If Not IsNothing(DBTrans) Then
                ' A command run on a connection with an open transaction must be given that
                ' transaction, or SqlClient refuses to run it.
                cmd.Transaction = DBTrans
            End If

            Using da As New SqlDataAdapter(cmd)
                Try
                    ' Fill runs every statement of the batch and adds one table for each result
                    ' set, in order.
                    da.Fill(Ret)
                    For i As Integer = 0 To Ret.Tables.Count - 1
                        ' The renaming happens only after a successful Fill. After a failure the
                        ' tables keep the default names Fill gave them.
                        Ret.Tables(i).TableName = "d" & i.ToString
                    Next
                Catch ex As Exception
                    ' The error is logged. Outside a transaction it is swallowed, and the DataSet
                    ' is returned with whatever was filled, often no tables. Inside a transaction
                    ' a new exception carrying ex.ToString is thrown, so the caller can roll back.
                    LogError(ex, " ::Safemoves.GetDataTable")
                    If Not IsNothing(DBTrans) Then
                        Throw New Exception(ex.ToString)
                    End If
                End Try
            End Using
        End Using


        Return Ret
    End Function

    ''' <summary>
    ''' Get list of safemoves
    ''' </summary>
    Public Function GetListDataObj(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), Optional ByVal RowNumber As RangeInfo = Nothing, Optional ByVal ResultsCount As Integer = 0, Optional ByVal SortColumns As List(Of SortColumn) = Nothing, Optional ByVal GroupBy As List(Of EnumColumns) = Nothing) As List(Of safemoveInfo)
        ' Runs GetDataTable with RandomResults off and no transaction, then copies each row of the
        ' first table into a new safemoveInfo. Only the requested columns are read and the other
        ' fields keep their defaults. The RowNumber column and the count table of a paged query
        ' are ignored.
        Dim Ret As New List(Of safemoveInfo)

        Try
            Dim r As System.Data.DataRow
            ' If GetDataTable failed and returned a DataSet with no tables, Tables(0) throws here,
            ' and the catch below turns that into a Nothing result. An exception from building the
            ' filters ends the same way.
            For Each r In GetDataTable(Cols, Filters, RowNumber, ResultsCount, SortColumns, False, GroupBy, Nothing).Tables(0).Rows
                Dim row As New safemoveInfo 'Add the row to the list
                For Each col In Cols
                    ' Each column is read by the name GetColumnName gives, the same name the
                    ' select list used, so the lookup matches. A column in Cols that has no Case
                    ' here, such as NoColumnName, is skipped.
                    Select Case col
                        Case EnumColumns.Movedate
                            If Not IsDBNull(r(GetColumnName(col))) Then
                                ' CInt rounds a fractional value to the nearest whole number, with
                                ' halves going to the even number, so 2.5 becomes 2 and 3.5
                                ' becomes 4. The Int32 fields hold only whole numbers.
                                row.Movedate = CInt(r(GetColumnName(col)))
                            End If

                        Case EnumColumns.Serial
                            If Not IsDBNull(r(GetColumnName(col))) Then
                                row.Serial = CInt(r(GetColumnName(col)))
                            End If

                        Case EnumColumns.Safe
                            If Not IsDBNull(r(GetColumnName(col))) Then
                                row.Safe = CInt(r(GetColumnName(col)))
                            End If

                        Case EnumColumns.Qtyin
                            If Not IsDBNull(r(GetColumnName(col))) Then
                                row.Qtyin = CDec(r(GetColumnName(col)))
                            End If

                        Case EnumColumns.Qtyout
                            If Not IsDBNull(r(GetColumnName(col))) Then
                                row.Qtyout = CDec(r(GetColumnName(col)))
                            End If

                        Case EnumColumns.Scode
                            If Not IsDBNull(r(GetColumnName(col))) Then
                                row.Scode = CInt(r(GetColumnName(col)))
                            End If

                        Case EnumColumns.Movetext
                            If Not IsDBNull(r(GetColumnName(col))) Then
                                row.Movetext = CStr(r(GetColumnName(col)))
                            End If

                        Case EnumColumns.Flag
                            If Not IsDBNull(r(GetColumnName(col))) Then
                                row.Flag = CInt(r(GetColumnName(col)))
                            End If

                        Case EnumColumns.Movecode
                            If Not IsDBNull(r(GetColumnName(col))) Then
                                row.Movecode = CInt(r(GetColumnName(col)))
                            End If

                        Case EnumColumns.Sidecode
                            If Not IsDBNull(r(GetColumnName(col))) Then
                                row.Sidecode = CInt(r(GetColumnName(col)))
                            End If

                        Case EnumColumns.Code
                            If Not IsDBNull(r(GetColumnName(col))) Then
                                row.Code = CInt(r(GetColumnName(col)))
                            End If

                        Case EnumColumns.Check
                            If Not IsDBNull(r(GetColumnName(col))) Then
                                row.Check = CInt(r(GetColumnName(col)))
                            End If

                        Case EnumColumns.Bankmove
                            If Not IsDBNull(r(GetColumnName(col))) Then
                                row.Bankmove = CInt(r(GetColumnName(col)))
                            End If

                        Case EnumColumns.Sidename
                            If Not IsDBNull(r(GetColumnName(col))) Then
                                row.Sidename = CStr(r(GetColumnName(col)))
                            End If

                        Case EnumColumns.Pos
                            If Not IsDBNull(r(GetColumnName(col))) Then
                                row.Pos = CInt(r(GetColumnName(col)))
                            End If

                        Case EnumColumns.Adjustment
                            If Not IsDBNull(r(GetColumnName(col))) Then
                                row.Adjustment = CInt(r(GetColumnName(col)))
                            End If

                        Case EnumColumns.Servernow
                            If Not IsDBNull(r(GetColumnName(col))) Then
                                row.Servernow = CDate(r(GetColumnName(col)))
                            End If

                        Case EnumColumns.Cc
                            If Not IsDBNull(r(GetColumnName(col))) Then
                                row.Cc = CInt(r(GetColumnName(col)))
                            End If

                        Case EnumColumns.Coin
                            If Not IsDBNull(r(GetColumnName(col))) Then
                                row.Coin = CInt(r(GetColumnName(col)))
                            End If

                        Case EnumColumns.Groupkey
                            If Not IsDBNull(r(GetColumnName(col))) Then
                                row.Groupkey = CInt(r(GetColumnName(col)))
                            End If

                        Case EnumColumns.Coinrate
                            If Not IsDBNull(r(GetColumnName(col))) Then
                                row.Coinrate = CDec(r(GetColumnName(col)))
                            End If

                        Case EnumColumns.Collector
                            If Not IsDBNull(r(GetColumnName(col))) Then
                                row.Collector = CInt(r(GetColumnName(col)))
                            End If

                        Case EnumColumns.PaidToPersonName
                            If Not IsDBNull(r(GetColumnName(col))) Then
                                row.PaidToPersonName = CStr(r(GetColumnName(col)))
                            End If

                        Case EnumColumns.PaidToIDNo
                            If Not IsDBNull(r(GetColumnName(col))) Then
                                row.PaidToIDNo = CStr(r(GetColumnName(col)))
                            End If

                    End Select
                Next

                ' Rows are added in the order the table holds them, which is the requested sort
                ' order, or RowNumber order for a paged call.
                Ret.Add(row)
            Next
            r = Nothing
        Catch ex As Exception
            LogError(ex, " :: Safemoves.GetListDataObj")
            ' On any failure the method logs the error and returns Nothing; it never returns a
            ' partial list.
            Ret = Nothing
        End Try
        Return Ret
    End Function

    ''' <summary>
    ''' Get Data Object of Safemoves
    ''' </summary>
    Public Function GetObject(ByVal Movedate As Int32, ByVal Serial As Int32, ByVal Safe As Int32, ByVal Qtyin As Decimal, ByVal Qtyout As Decimal, ByVal Scode As Int32, ByVal Movetext As String, ByVal Flag As Int32, ByVal Movecode As Int32, ByVal Sidecode As Int32, ByVal Code As Int32, ByVal Check As Int32, ByVal Bankmove As Int32, ByVal Sidename As String, ByVal Pos As Int32, ByVal Adjustment As Int32, ByVal Servernow As Date, ByVal Cc As Int32, ByVal Coin As Int32, ByVal Groupkey As Int32, ByVal Coinrate As Decimal, ByVal Collector As Int32, ByVal PaidToPersonName As String, ByVal PaidToIDNo As String) As safemoveInfo
        ' Builds a safemoveInfo from values already in memory. Nothing is read from or written to
        ' the database, and the cache is not changed. The parameters follow the field order of
        ' safemoveInfo.
        Dim Ret As New safemoveInfo
        With Ret
            .Movedate = Movedate
            .Serial = Serial
            .Safe = Safe
            .Qtyin = Qtyin
            .Qtyout = Qtyout
            .Scode = Scode
            .Movetext = Movetext
            .Flag = Flag
            .Movecode = Movecode
            .Sidecode = Sidecode
            .Code = Code
            .Check = Check
            .Bankmove = Bankmove
            .Sidename = Sidename
            .Pos = Pos
            .Adjustment = Adjustment
            .Servernow = Servernow
            .Cc = Cc
            .Coin = Coin
            .Groupkey = Groupkey
            .Coinrate = Coinrate
            .Collector = Collector
            .PaidToPersonName = PaidToPersonName
            .PaidToIDNo = PaidToIDNo

        End With
        Return Ret
    End Function

#End Region

#Region "Get Set"

    ''' <summary>
    ''' Indexed by Serial. With UpdateInternalObj False the call writes only to the database, with
    ''' UpdateDB False it changes only the cache, and by default it does both. DBTrans places the
    ''' update inside the caller's transaction. Every column property below follows this same
    ''' pattern.
    ''' </summary>
    Public Property Movedate(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Int32
        Get
            ' When the cached object holds this Serial, the getter returns it. Otherwise it loads
            ' the record and caches it. If that load fails, LoadItem returns Nothing and
            ' CheckLoaded throws.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Movedate
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Movedate
            End If
        End Get
        Set(ByVal value As Int32)
            ' Builds an UPDATE for this one column. For Serial 42 the statement reads Update
            ' Safemoves set [Movedate]=@Movedate where Serial=42.
            If UpdateDB Then
                Dim Fieldname As String = GetColumnName(EnumColumns.Movedate)
                Dim SqlStr As New StringBuilder("Update Safemoves set ")
                ' Serial is an Int32, so appending it writes only digits and a sign. The new value
                ' is sent as the parameter named after the column.
                SqlStr.Append("[").Append(Fieldname).Append("]=@").Append(Fieldname).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim Con As SqlConnection = Nothing
                Dim IsTrans As Boolean = False
                ' Without a transaction the setter owns a new connection and opens, closes and
                ' disposes it. With a transaction the connection belongs to the caller and is
                ' neither opened nor closed here.
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    IsTrans = True
                End If
                Using cmd As New SqlCommand(SqlStr.ToString, Con)
                    SqlStr = Nothing
                    ' AddWithValue takes the SQL type from the Int32 value, so the column receives
                    ' an int parameter.
                    cmd.Parameters.AddWithValue("@" & Fieldname, value)
                    Try
                        If IsTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        ' The number of affected rows is not checked. An unknown Serial updates
                        ' nothing, still counts as success, and the cache step below still runs.
                        cmd.ExecuteNonQuery()
                        If Not IsTrans Then
                            Con.Close()
                        End If
                    Catch ex As Exception
                        ' Inside a transaction a failure is rethrown, carried by a new Exception, so
                        ' the caller can roll back. On that path nothing is logged, and the cache
                        ' update below is skipped. Outside a transaction the failure is logged and
                        ' then thrown, so the cache update is skipped there too.
                        If IsTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Safemoves.Movedate")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        ' The Dispose is in Finally, so the connection is released on both success
                        ' and failure. After the earlier Close it has nothing more to release.
                        If Not IsTrans Then
                            Con.Dispose()
                        End If
                    End Try
                End Using
            End If
            ' This step runs only after a write that worked or was skipped, and changes the cache
            ' only when it holds this Serial; otherwise the next getter loads the record.
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Movedate = value
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same pattern as Movedate. ToString_Details looks up the safe serial stored here through
    ''' GetSafesTbl to print its name.
    ''' </summary>
    Public Property Safe(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Int32
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Safe
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Safe
            End If
        End Get
        Set(ByVal value As Int32)
            If UpdateDB Then
                Dim Fieldname As String = GetColumnName(EnumColumns.Safe)
                Dim SqlStr As New StringBuilder("Update Safemoves set ")
                SqlStr.Append("[").Append(Fieldname).Append("]=@").Append(Fieldname).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim Con As SqlConnection = Nothing
                Dim IsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    IsTrans = True
                End If
                Using cmd As New SqlCommand(SqlStr.ToString, Con)
                    SqlStr = Nothing
                    cmd.Parameters.AddWithValue("@" & Fieldname, value)
                    Try
                        If IsTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not IsTrans Then
                            Con.Close()
                        End If
                    Catch ex As Exception
                        If IsTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Safemoves.Safe")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not IsTrans Then
                            Con.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Safe = value
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Decimal column. Changing it between zero and nonzero switches the ToString_Details heading
    ''' between cash-in and cash-out, and the value is added to Qtyout for the printed amount.
    ''' </summary>
    Public Property Qtyin(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Decimal
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Qtyin
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Qtyin
            End If
        End Get
        Set(ByVal value As Decimal)
            If UpdateDB Then
                Dim Fieldname As String = GetColumnName(EnumColumns.Qtyin)
                Dim SqlStr As New StringBuilder("Update Safemoves set ")
                SqlStr.Append("[").Append(Fieldname).Append("]=@").Append(Fieldname).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim Con As SqlConnection = Nothing
                Dim IsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    IsTrans = True
                End If
                Using cmd As New SqlCommand(SqlStr.ToString, Con)
                    SqlStr = Nothing
                    ' A Decimal value is sent as a SQL decimal parameter, so it reaches the column
                    ' without passing through floating point.
                    cmd.Parameters.AddWithValue("@" & Fieldname, value)
                    Try
                        If IsTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not IsTrans Then
                            Con.Close()
                        End If
                    Catch ex As Exception
                        If IsTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Safemoves.Qtyin")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not IsTrans Then
                            Con.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Qtyin = value
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Decimal column like Qtyin. Nothing here prevents both amounts from being set on one record;
    ''' ToString_Details would then print their sum under the cash-in heading.
    ''' </summary>
    Public Property Qtyout(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Decimal
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Qtyout
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Qtyout
            End If
        End Get
        Set(ByVal value As Decimal)
            If UpdateDB Then
                Dim Fieldname As String = GetColumnName(EnumColumns.Qtyout)
                Dim SqlStr As New StringBuilder("Update Safemoves set ")
                SqlStr.Append("[").Append(Fieldname).Append("]=@").Append(Fieldname).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim Con As SqlConnection = Nothing
                Dim IsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    IsTrans = True
                End If
                Using cmd As New SqlCommand(SqlStr.ToString, Con)
                    SqlStr = Nothing
                    cmd.Parameters.AddWithValue("@" & Fieldname, value)
                    Try
                        If IsTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not IsTrans Then
                            Con.Close()
                        End If
                    Catch ex As Exception
                        If IsTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Safemoves.Qtyout")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not IsTrans Then
                            Con.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Qtyout = value
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Integer key that ToString_Details resolves through GetsoftUsersTbl for the created-by line.
    ''' The setter writes it without checking that such a user exists.
    ''' </summary>
    Public Property Scode(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Int32
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Scode
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Scode
            End If
        End Get
        Set(ByVal value As Int32)
            If UpdateDB Then
                Dim Fieldname As String = GetColumnName(EnumColumns.Scode)
                Dim SqlStr As New StringBuilder("Update Safemoves set ")
                SqlStr.Append("[").Append(Fieldname).Append("]=@").Append(Fieldname).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim Con As SqlConnection = Nothing
                Dim IsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    IsTrans = True
                End If
                Using cmd As New SqlCommand(SqlStr.ToString, Con)
                    SqlStr = Nothing
                    cmd.Parameters.AddWithValue("@" & Fieldname, value)
                    Try
                        If IsTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not IsTrans Then
                            Con.Close()
                        End If
                    Catch ex As Exception
                        If IsTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Safemoves.Scode")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not IsTrans Then
                            Con.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Scode = value
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Text column. The value is sent as a string parameter, so quotes and other characters in it
    ''' go into the column as they are, with no escaping needed.
    ''' </summary>
    Public Property Movetext(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As String
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Movetext
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Movetext
            End If
        End Get
        Set(ByVal value As String)
            If UpdateDB Then
                Dim Fieldname As String = GetColumnName(EnumColumns.Movetext)
                Dim SqlStr As New StringBuilder("Update Safemoves set ")
                SqlStr.Append("[").Append(Fieldname).Append("]=@").Append(Fieldname).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim Con As SqlConnection = Nothing
                Dim IsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    IsTrans = True
                End If
                Using cmd As New SqlCommand(SqlStr.ToString, Con)
                    SqlStr = Nothing
                    ' A string passed to AddWithValue becomes an nvarchar parameter sized to the
                    ' value.
                    cmd.Parameters.AddWithValue("@" & Fieldname, value)
                    Try
                        If IsTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not IsTrans Then
                            Con.Close()
                        End If
                    Catch ex As Exception
                        If IsTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Safemoves.Movetext")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not IsTrans Then
                            Con.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Movetext = value
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Integer column that this class gives no meaning to; it is read with CInt and written back as
    ''' a plain Int32.
    ''' </summary>
    Public Property Flag(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Int32
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Flag
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Flag
            End If
        End Get
        Set(ByVal value As Int32)
            If UpdateDB Then
                Dim Fieldname As String = GetColumnName(EnumColumns.Flag)
                Dim SqlStr As New StringBuilder("Update Safemoves set ")
                SqlStr.Append("[").Append(Fieldname).Append("]=@").Append(Fieldname).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim Con As SqlConnection = Nothing
                Dim IsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    IsTrans = True
                End If
                Using cmd As New SqlCommand(SqlStr.ToString, Con)
                    SqlStr = Nothing
                    cmd.Parameters.AddWithValue("@" & Fieldname, value)
                    Try
                        If IsTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not IsTrans Then
                            Con.Close()
                        End If
                    Catch ex As Exception
                        If IsTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Safemoves.Flag")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not IsTrans Then
                            Con.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Flag = value
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Integer column read with CInt by LoadItem and GetListDataObj. Outside a transaction a
    ''' failure is logged under the tag Safemoves.Movecode, which names the column that failed.
    ''' </summary>
    Public Property Movecode(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Int32
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Movecode
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Movecode
            End If
        End Get
        Set(ByVal value As Int32)
            If UpdateDB Then
                Dim Fieldname As String = GetColumnName(EnumColumns.Movecode)
                Dim SqlStr As New StringBuilder("Update Safemoves set ")
                SqlStr.Append("[").Append(Fieldname).Append("]=@").Append(Fieldname).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim Con As SqlConnection = Nothing
                Dim IsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    IsTrans = True
                End If
                Using cmd As New SqlCommand(SqlStr.ToString, Con)
                    SqlStr = Nothing
                    cmd.Parameters.AddWithValue("@" & Fieldname, value)
                    Try
                        If IsTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not IsTrans Then
                            Con.Close()
                        End If
                    Catch ex As Exception
                        If IsTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Safemoves.Movecode")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not IsTrans Then
                            Con.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Movecode = value
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Integer column kept separate from Sidename. Setting one does not change the other, either in
    ''' the table or in the cache.
    ''' </summary>
    Public Property Sidecode(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Int32
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Sidecode
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Sidecode
            End If
        End Get
        Set(ByVal value As Int32)
            If UpdateDB Then
                Dim Fieldname As String = GetColumnName(EnumColumns.Sidecode)
                Dim SqlStr As New StringBuilder("Update Safemoves set ")
                SqlStr.Append("[").Append(Fieldname).Append("]=@").Append(Fieldname).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim Con As SqlConnection = Nothing
                Dim IsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    IsTrans = True
                End If
                Using cmd As New SqlCommand(SqlStr.ToString, Con)
                    SqlStr = Nothing
                    cmd.Parameters.AddWithValue("@" & Fieldname, value)
                    Try
                        If IsTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not IsTrans Then
                            Con.Close()
                        End If
                    Catch ex As Exception
                        If IsTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Safemoves.Sidecode")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not IsTrans Then
                            Con.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Sidecode = value
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' The number that ToString_Details prints after the voucher heading. It is a separate column
    ''' from Serial, which remains the key used in the WHERE of every setter.
    ''' </summary>
    Public Property Code(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Int32
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Code
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Code
            End If
        End Get
        Set(ByVal value As Int32)
            If UpdateDB Then
                Dim Fieldname As String = GetColumnName(EnumColumns.Code)
                Dim SqlStr As New StringBuilder("Update Safemoves set ")
                SqlStr.Append("[").Append(Fieldname).Append("]=@").Append(Fieldname).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim Con As SqlConnection = Nothing
                Dim IsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    IsTrans = True
                End If
                Using cmd As New SqlCommand(SqlStr.ToString, Con)
                    SqlStr = Nothing
                    cmd.Parameters.AddWithValue("@" & Fieldname, value)
                    Try
                        If IsTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not IsTrans Then
                            Con.Close()
                        End If
                    Catch ex As Exception
                        If IsTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Safemoves.Code")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not IsTrans Then
                            Con.Dispose()
                        End If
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
    ''' Int32 column. The getter returns 0 both for a stored 0 and for NULL, because LoadItem leaves
    ''' a NULL column at the field's default.
    ''' </summary>
    Public Property Check(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Int32
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Check
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Check
            End If
        End Get
        Set(ByVal value As Int32)
            If UpdateDB Then
                Dim Fieldname As String = GetColumnName(EnumColumns.Check)
                Dim SqlStr As New StringBuilder("Update Safemoves set ")
                SqlStr.Append("[").Append(Fieldname).Append("]=@").Append(Fieldname).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim Con As SqlConnection = Nothing
                Dim IsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    IsTrans = True
                End If
                Using cmd As New SqlCommand(SqlStr.ToString, Con)
                    SqlStr = Nothing
                    cmd.Parameters.AddWithValue("@" & Fieldname, value)
                    Try
                        If IsTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not IsTrans Then
                            Con.Close()
                        End If
                    Catch ex As Exception
                        If IsTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Safemoves.Check")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not IsTrans Then
                            Con.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Check = value
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Integer column. Calling the setter for a Serial that is not cached does no read at all, only
    ''' the UPDATE.
    ''' </summary>
    Public Property Bankmove(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Int32
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Bankmove
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Bankmove
            End If
        End Get
        Set(ByVal value As Int32)
            If UpdateDB Then
                Dim Fieldname As String = GetColumnName(EnumColumns.Bankmove)
                Dim SqlStr As New StringBuilder("Update Safemoves set ")
                SqlStr.Append("[").Append(Fieldname).Append("]=@").Append(Fieldname).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim Con As SqlConnection = Nothing
                Dim IsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    IsTrans = True
                End If
                Using cmd As New SqlCommand(SqlStr.ToString, Con)
                    SqlStr = Nothing
                    cmd.Parameters.AddWithValue("@" & Fieldname, value)
                    Try
                        If IsTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not IsTrans Then
                            Con.Close()
                        End If
                    Catch ex As Exception
                        If IsTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Safemoves.Bankmove")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not IsTrans Then
                            Con.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Bankmove = value
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Shown by ToString_Details as the account name. An empty string is written as an empty
    ''' string, not as NULL.
    ''' </summary>
    Public Property Sidename(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As String
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Sidename
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Sidename
            End If
        End Get
        Set(ByVal value As String)
            If UpdateDB Then
                Dim Fieldname As String = GetColumnName(EnumColumns.Sidename)
                Dim SqlStr As New StringBuilder("Update Safemoves set ")
                SqlStr.Append("[").Append(Fieldname).Append("]=@").Append(Fieldname).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim Con As SqlConnection = Nothing
                Dim IsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    IsTrans = True
                End If
                Using cmd As New SqlCommand(SqlStr.ToString, Con)
                    SqlStr = Nothing
                    cmd.Parameters.AddWithValue("@" & Fieldname, value)
                    Try
                        If IsTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not IsTrans Then
                            Con.Close()
                        End If
                    Catch ex As Exception
                        If IsTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Safemoves.Sidename")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not IsTrans Then
                            Con.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Sidename = value
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Integer column. A getter call for a Serial that is not cached loads every column of that
    ''' record and replaces the cache, so switching back and forth between two serials reloads the
    ''' record each time.
    ''' </summary>
    Public Property Pos(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Int32
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Pos
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Pos
            End If
        End Get
        Set(ByVal value As Int32)
            If UpdateDB Then
                Dim Fieldname As String = GetColumnName(EnumColumns.Pos)
                Dim SqlStr As New StringBuilder("Update Safemoves set ")
                SqlStr.Append("[").Append(Fieldname).Append("]=@").Append(Fieldname).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim Con As SqlConnection = Nothing
                Dim IsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    IsTrans = True
                End If
                Using cmd As New SqlCommand(SqlStr.ToString, Con)
                    SqlStr = Nothing
                    cmd.Parameters.AddWithValue("@" & Fieldname, value)
                    Try
                        If IsTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not IsTrans Then
                            Con.Close()
                        End If
                    Catch ex As Exception
                        If IsTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Safemoves.Pos")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not IsTrans Then
                            Con.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Pos = value
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Integer column. With UpdateDB False the call changes only the cached copy, and only when
    ''' DataObj holds this Serial; the table keeps its old value.
    ''' </summary>
    Public Property Adjustment(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Int32
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Adjustment
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Adjustment
            End If
        End Get
        Set(ByVal value As Int32)
            If UpdateDB Then
                Dim Fieldname As String = GetColumnName(EnumColumns.Adjustment)
                Dim SqlStr As New StringBuilder("Update Safemoves set ")
                SqlStr.Append("[").Append(Fieldname).Append("]=@").Append(Fieldname).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim Con As SqlConnection = Nothing
                Dim IsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    IsTrans = True
                End If
                Using cmd As New SqlCommand(SqlStr.ToString, Con)
                    SqlStr = Nothing
                    cmd.Parameters.AddWithValue("@" & Fieldname, value)
                    Try
                        If IsTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not IsTrans Then
                            Con.Close()
                        End If
                    Catch ex As Exception
                        If IsTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Safemoves.Adjustment")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not IsTrans Then
                            Con.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Adjustment = value
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Date column. The getter returns the value as CDate read it. For a record whose Servernow was
    ''' NULL it returns the default Date value.
    ''' </summary>
    Public Property Servernow(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Date
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Servernow
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Servernow
            End If
        End Get
        Set(ByVal value As Date)
            If UpdateDB Then
                Dim Fieldname As String = GetColumnName(EnumColumns.Servernow)
                Dim SqlStr As New StringBuilder("Update Safemoves set ")
                SqlStr.Append("[").Append(Fieldname).Append("]=@").Append(Fieldname).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim Con As SqlConnection = Nothing
                Dim IsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    IsTrans = True
                End If
                Using cmd As New SqlCommand(SqlStr.ToString, Con)
                    SqlStr = Nothing
                    ' A Date goes through AddWithValue as a DateTime parameter, so the column
                    ' receives both the date and the time parts of the value.
                    cmd.Parameters.AddWithValue("@" & Fieldname, value)
                    Try
                        If IsTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not IsTrans Then
                            Con.Close()
                        End If
                    Catch ex As Exception
                        If IsTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Safemoves.Servernow")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not IsTrans Then
                            Con.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Servernow = value
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Follows the same read and write pattern. Its value is stored and returned unchanged as an
    ''' Int32.
    ''' </summary>
    Public Property Cc(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Int32
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Cc
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Cc
            End If
        End Get
        Set(ByVal value As Int32)
            If UpdateDB Then
                Dim Fieldname As String = GetColumnName(EnumColumns.Cc)
                Dim SqlStr As New StringBuilder("Update Safemoves set ")
                SqlStr.Append("[").Append(Fieldname).Append("]=@").Append(Fieldname).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim Con As SqlConnection = Nothing
                Dim IsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    IsTrans = True
                End If
                Using cmd As New SqlCommand(SqlStr.ToString, Con)
                    SqlStr = Nothing
                    cmd.Parameters.AddWithValue("@" & Fieldname, value)
                    Try
                        If IsTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not IsTrans Then
                            Con.Close()
                        End If
                    Catch ex As Exception
                        If IsTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Safemoves.Cc")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not IsTrans Then
                            Con.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Cc = value
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Zero selects the local currency name in ToString_Details, and a nonzero value also makes
    ''' that text show Coinrate. Setting Coin does not change Coinrate.
    ''' </summary>
    Public Property Coin(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Int32
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Coin
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Coin
            End If
        End Get
        Set(ByVal value As Int32)
            If UpdateDB Then
                Dim Fieldname As String = GetColumnName(EnumColumns.Coin)
                Dim SqlStr As New StringBuilder("Update Safemoves set ")
                SqlStr.Append("[").Append(Fieldname).Append("]=@").Append(Fieldname).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim Con As SqlConnection = Nothing
                Dim IsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    IsTrans = True
                End If
                Using cmd As New SqlCommand(SqlStr.ToString, Con)
                    SqlStr = Nothing
                    cmd.Parameters.AddWithValue("@" & Fieldname, value)
                    Try
                        If IsTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not IsTrans Then
                            Con.Close()
                        End If
                    Catch ex As Exception
                        If IsTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Safemoves.Coin")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not IsTrans Then
                            Con.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Coin = value
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Integer column. No method in this class filters or groups by it unless a caller passes it in
    ''' Filters or GroupBy.
    ''' </summary>
    Public Property Groupkey(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Int32
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Groupkey
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Groupkey
            End If
        End Get
        Set(ByVal value As Int32)
            If UpdateDB Then
                Dim Fieldname As String = GetColumnName(EnumColumns.Groupkey)
                Dim SqlStr As New StringBuilder("Update Safemoves set ")
                SqlStr.Append("[").Append(Fieldname).Append("]=@").Append(Fieldname).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim Con As SqlConnection = Nothing
                Dim IsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    IsTrans = True
                End If
                Using cmd As New SqlCommand(SqlStr.ToString, Con)
                    SqlStr = Nothing
                    cmd.Parameters.AddWithValue("@" & Fieldname, value)
                    Try
                        If IsTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not IsTrans Then
                            Con.Close()
                        End If
                    Catch ex As Exception
                        If IsTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Safemoves.Groupkey")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not IsTrans Then
                            Con.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Groupkey = value
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Decimal column printed by ToString_Details with #,0.00, which shows only two decimals even
    ''' when more are stored; for example 3.6725 appears as 3.67.
    ''' </summary>
    Public Property Coinrate(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Decimal
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Coinrate
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Coinrate
            End If
        End Get
        Set(ByVal value As Decimal)
            If UpdateDB Then
                Dim Fieldname As String = GetColumnName(EnumColumns.Coinrate)
                Dim SqlStr As New StringBuilder("Update Safemoves set ")
                SqlStr.Append("[").Append(Fieldname).Append("]=@").Append(Fieldname).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim Con As SqlConnection = Nothing
                Dim IsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    IsTrans = True
                End If
                Using cmd As New SqlCommand(SqlStr.ToString, Con)
                    SqlStr = Nothing
                    cmd.Parameters.AddWithValue("@" & Fieldname, value)
                    Try
                        If IsTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not IsTrans Then
                            Con.Close()
                        End If
                    Catch ex As Exception
                        If IsTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Safemoves.Coinrate")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not IsTrans Then
                            Con.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Coinrate = value
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Integer column read with CInt and written as an int parameter. Like the other setters, it
    ''' throws on failure instead of returning a status.
    ''' </summary>
    Public Property Collector(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Int32
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Collector
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Collector
            End If
        End Get
        Set(ByVal value As Int32)
            If UpdateDB Then
                Dim Fieldname As String = GetColumnName(EnumColumns.Collector)
                Dim SqlStr As New StringBuilder("Update Safemoves set ")
                SqlStr.Append("[").Append(Fieldname).Append("]=@").Append(Fieldname).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim Con As SqlConnection = Nothing
                Dim IsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    IsTrans = True
                End If
                Using cmd As New SqlCommand(SqlStr.ToString, Con)
                    SqlStr = Nothing
                    cmd.Parameters.AddWithValue("@" & Fieldname, value)
                    Try
                        If IsTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not IsTrans Then
                            Con.Close()
                        End If
                    Catch ex As Exception
                        If IsTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Safemoves.Collector")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not IsTrans Then
                            Con.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Collector = value
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Text column written through a parameter. A NULL in the table reads back as an empty string,
    ''' because LoadItem skips DBNull and the field starts out empty.
    ''' </summary>
    Public Property PaidToPersonName(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As String
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.PaidToPersonName
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).PaidToPersonName
            End If
        End Get
        Set(ByVal value As String)
            If UpdateDB Then
                Dim Fieldname As String = GetColumnName(EnumColumns.PaidToPersonName)
                Dim SqlStr As New StringBuilder("Update Safemoves set ")
                SqlStr.Append("[").Append(Fieldname).Append("]=@").Append(Fieldname).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim Con As SqlConnection = Nothing
                Dim IsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    IsTrans = True
                End If
                Using cmd As New SqlCommand(SqlStr.ToString, Con)
                    SqlStr = Nothing
                    cmd.Parameters.AddWithValue("@" & Fieldname, value)
                    Try
                        If IsTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not IsTrans Then
                            Con.Close()
                        End If
                    Catch ex As Exception
                        If IsTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Safemoves.PaidToPersonName")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not IsTrans Then
                            Con.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.PaidToPersonName = value
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Text column like PaidToPersonName. When DataObj holds this Serial, the getter returns the
    ''' cached text, which can differ from the table if the row was changed elsewhere after it was
    ''' loaded.
    ''' </summary>
    Public Property PaidToIDNo(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As String
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.PaidToIDNo
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).PaidToIDNo
            End If
        End Get
        Set(ByVal value As String)
            If UpdateDB Then
                Dim Fieldname As String = GetColumnName(EnumColumns.PaidToIDNo)
                Dim SqlStr As New StringBuilder("Update Safemoves set ")
                SqlStr.Append("[").Append(Fieldname).Append("]=@").Append(Fieldname).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim Con As SqlConnection = Nothing
                Dim IsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    IsTrans = True
                End If
                Using cmd As New SqlCommand(SqlStr.ToString, Con)
                    SqlStr = Nothing
                    cmd.Parameters.AddWithValue("@" & Fieldname, value)
                    Try
                        If IsTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not IsTrans Then
                            Con.Close()
                        End If
                    Catch ex As Exception
                        If IsTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Safemoves.PaidToIDNo")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not IsTrans Then
                            Con.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.PaidToIDNo = value
                End If
            End If
        End Set
    End Property

#End Region

#Region "Extra Options of Structs"

    ''' <summary>
    ''' Maps each member to its column name, which equals the member name; NoColumnName gives an
    ''' empty string. Case Else returns ToString, so an integer cast to EnumColumns that matches no
    ''' member, such as 99, gives the text 99.
    ''' </summary>
    Public Function GetColumnName(ByVal Col As EnumColumns) As String
        Select Case Col
            Case EnumColumns.Movedate
                Return "Movedate"

            Case EnumColumns.Serial
                Return "Serial"

            Case EnumColumns.Safe
                Return "Safe"

            Case EnumColumns.Qtyin
                Return "Qtyin"

            Case EnumColumns.Qtyout
                Return "Qtyout"

            Case EnumColumns.Scode
                Return "Scode"

            Case EnumColumns.Movetext
                Return "Movetext"

            Case EnumColumns.Flag
                Return "Flag"

            Case EnumColumns.Movecode
                Return "Movecode"

            Case EnumColumns.Sidecode
                Return "Sidecode"

            Case EnumColumns.Code
                Return "Code"

            Case EnumColumns.Check
                Return "Check"

            Case EnumColumns.Bankmove
                Return "Bankmove"

            Case EnumColumns.Sidename
                Return "Sidename"

            Case EnumColumns.Pos
                Return "Pos"

            Case EnumColumns.Adjustment
                Return "Adjustment"

            Case EnumColumns.Servernow
                Return "Servernow"

            Case EnumColumns.Cc
                Return "Cc"

            Case EnumColumns.Coin
                Return "Coin"

            Case EnumColumns.Groupkey
                Return "Groupkey"

            Case EnumColumns.Coinrate
                Return "Coinrate"

            Case EnumColumns.Collector
                Return "Collector"

            Case EnumColumns.PaidToPersonName
                Return "PaidToPersonName"

            Case EnumColumns.PaidToIDNo
                Return "PaidToIDNo"

            ' Getfilters tests for NoColumnName before calling here and writes no column for it.
            Case EnumColumns.NoColumnName
                Return ""

            Case Else
                Return Col.ToString
        End Select
    End Function

#End Region

#Region "Private Functions"

    ''' <summary>
    ''' Returns an empty string when there are no sort columns and no random order, so callers can
    ''' append the result in every case. For example, Movedate descending followed by Serial gives
    ''' order by [Movedate] desc,[Serial].
    ''' </summary>
    Private Function GetSortQuery(ByVal SortCols As List(Of SortColumn), Optional ByVal RandomResults As Boolean = False) As String
        Dim Ret As New StringBuilder
        With Ret
            If Not IsNothing(SortCols) AndAlso SortCols.Count > 0 Then
                .Append(" order by ")
                Dim Sort As SortColumn
                For Each Sort In SortCols
                    ' Column names are put in brackets, and each term ends with a comma, which the
                    ' Remove below takes off the last term.
                    .Append("[").Append(GetColumnName(Sort.Column)).Append("]").Append(IIf(Sort.IsDesc = True, " desc", "")).Append(",")
                Next
                .Remove(.Length - 1, 1)
            End If
            ' newid() gives each row a new random value, so ordering by it shuffles the rows.
            ' After sort columns it only breaks ties between rows with equal keys.
            If RandomResults Then
                If Ret.Length > 0 Then
                    .Append(",").Append("newid()")
                Else
                    ' With no sort columns the clause is order by newid() alone. The paged path in
                    ' GetDataTable never gets this form, because it takes the sort text only when
                    ' columns exist.
                    .Append(" order by newid() ")
                End If
            End If
        End With


        Return Ret.ToString
    End Function

    Private Function Getfilters(ByVal Filters As List(Of Criteria), ByRef PList As List(Of SqlParameter)) As String
        Dim Ret As New StringBuilder
        If Not IsNothing(Filters) Then
            With Ret
                Dim IsRangeOK As Boolean = True
                For Each filterInfo As Criteria In Filters
                    ' IsRangeOK is reset for each filter. Only a RangeValues filter whose
                    ' RangeInfo is disabled sets it to False, and then the whole term, connector
                    ' included, is left out.
                    IsRangeOK = True
                    If filterInfo.DataType = EnumDataType.RangeValues Then
                        If Not IsNothing(filterInfo.KeyValue) Then
                            IsRangeOK = CType(filterInfo.KeyValue, RangeInfo).Enable
                        End If
                    End If

                    If IsRangeOK Then
                        ' SQL binds and more tightly than or, so an OR_ term without brackets
                        ' splits the clause: Serial<>0 and A or B also matches rows that meet only
                        ' B. Brackets from Position keep an or group together, as in and (A or B).
                        Select Case filterInfo.ConditionType
                            Case EnumCondition_And_Or.And_
                                .Append(" and ")

                            Case EnumCondition_And_Or.OR_
                                .Append(" or ")

                            Case EnumCondition_And_Or.Empty_
                        End Select

                        Select Case filterInfo.Position
                            ' The bracket comes after the connector, so an opening term reads and
                            ' ( followed by its condition.
                            Case EnumConditionPosition.OpenBracket
                                .Append("(")
                        End Select

                        'if contains then start operation name and open bracket 
                        Select Case filterInfo.Operation
                            Case EnumOperation.Contains
                                ' For Contains the operation text comes first, and the column and
                                ' value become its two arguments inside the brackets, separated by
                                ' a comma.
                                .Append(GetOperation(filterInfo.Operation)).Append("(")
                        End Select

                        Select Case filterInfo.ColName
                            ' NoColumnName writes no column, which leaves a term made only of the
                            ' operation and the value.
                            Case EnumColumns.NoColumnName
                            Case Else
                                .Append(GetColumnName(filterInfo.ColName))
                        End Select

                        Select Case filterInfo.Operation
                            Case EnumOperation.Contains
                                .Append(", ")

                            ' NO_Operation writes no operator, so the value follows the column
                            ' directly.
                            Case EnumOperation.NO_Operation
                            Case Else
                                .Append(GetOperation(filterInfo.Operation))
                        End Select

                        Select Case filterInfo.DataType
                            Case EnumDataType.Txt
                                If filterInfo.Operation = EnumOperation.Contains Then
                                    ' The search words are rewritten by GetSearchQuery first, and
                                    ' the whole result is sent as one parameter.
                                    .Append(AddFilterParameter(GetSearchQuery(filterInfo.KeyValue.ToString, filterInfo.ContainsType), PList))
                                Else
                                    .Append(AddFilterParameter(filterInfo.KeyValue.ToString, PList))
                                End If
                                ' The parameter gets a numbered name, so two Txt filters on one
                                ' column do not repeat a name.

                            Case EnumDataType.ListOfInteger
                                ' GetSerialsStrFromList writes the integers into the SQL text
                                ' instead of sending them as parameters, so the number of values
                                ' does not change the parameter count.
                                .Append(GetSerialsStrFromList(CType(filterInfo.KeyValue, List(Of Integer))))

                            Case EnumDataType.Int
                                ' CInt writes the number as digits. A value CInt cannot convert
                                ' throws here, outside the try in GetDataTable, so the exception
                                ' reaches GetDataTable's caller.
                                .Append(CInt(filterInfo.KeyValue))

                            Case EnumDataType.RangeValues
                                ' IsRangeOK is always True at this point, because a disabled range
                                ' already skipped the whole filter. The two bounds become
                                ' consecutive parameters joined by And, such as @fp0 And @fp1, the
                                ' shape a between test needs.
                                If IsRangeOK Then
                                    With filterInfo.KeyValue
                                        Dim Range As RangeInfo = CType(filterInfo.KeyValue, RangeInfo)
                                        Ret.Append(AddFilterParameter(Range.FromValue, PList)).Append(" And ").Append(AddFilterParameter(Range.ToValue, PList))
                                        Range = Nothing
                                    End With

                                End If

                            ' No_DATA adds no value text and no parameter.
                            Case EnumDataType.No_DATA

                            Case Else
                                ' Any other type is sent as a parameter holding KeyValue
                                ' unchanged, so its .NET type decides the SQL type.
                                .Append(AddFilterParameter(filterInfo.KeyValue, PList))
                        End Select

                        'if contains then close bracket
                        Select Case filterInfo.Operation
                            Case EnumOperation.Contains
                                ' Closes the argument list opened for Contains, before any bracket
                                ' from Position.
                                .Append(")")
                        End Select

                        Select Case filterInfo.Position
                            Case EnumConditionPosition.CloseBracket
                                .Append(")")
                        End Select
                    End If
                Next
            End With
        End If
        Return Ret.ToString
    End Function

    Private Function AddFilterParameter(ByVal Value As Object, ByRef PList As List(Of SqlParameter)) As String
        Dim Name As String = "@fp" & PList.Count.ToString
        Dim Param As New SqlParameter()
        Param.ParameterName = Name
        Param.Value = If(IsNothing(Value), CObj(DBNull.Value), Value)
        PList.Add(Param)
        Return Name
    End Function

    Private Function GetSearchQuery(ByVal Str As String, Optional ByVal ContainsType As EnumCondition_And_Or = EnumCondition_And_Or.And_) As String
        ' Words are split on spaces, empty ones dropped, and joined by And or Or as ContainsType says. Words
        ' inside a quoted phrase are joined by near instead. Example: a "b c" d becomes a And "b
        ' near c" And d.
        Dim Ret As New StringBuilder
        ' Splitting on single spaces with RemoveEmptyEntries makes a run of spaces count as one
        ' gap. An empty or all-space string gives no words and an empty result.
        Dim WordsArray() As String = Str.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        Dim i As Integer = 0
        ' Stays True while the loop is inside a quoted phrase.
        Dim connecterFound As Boolean = False

        With Ret
            For i = 0 To WordsArray.Length - 1
                ' No joining word goes before the first word.
                If i <> 0 Then
                    If connecterFound Then
                        ' A quote standing alone as a word gets no near on either side. For
                        ' example, a, a lone quote, b, c and a lone quote give a And "b near c"
                        ' with no stray near around the quotes.
                        If Not (WordsArray(i - 1) = """") And Not (WordsArray(i) = """") Then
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

                ' Each word containing an odd number of quotes toggles whether the following words
                ' are inside a phrase.
                If (WordsArray(i).Length - WordsArray(i).Replace(Chr(34), "").Length) Mod 2 = 1 Then
                    ' The flag turns on at the word holding the opening quote and off at the word
                    ' holding the closing quote. The closing word is therefore still joined by
                    ' near, and the word after it by And or Or.
                    If connecterFound Then
                        connecterFound = False
                    Else
                        connecterFound = True
                    End If
                End If

                ' Words keep their quotes, so the phrase marks reach the search text unchanged.
                Ret.Append(WordsArray(i))

            Next
        End With

        Return Ret.ToString
    End Function

    ''' <summary>
    ''' Removes common English words and any single letter or digit standing as a whole word,
    ''' ignoring case, then collapses the spaces and trims the result. For example, the cat in a box
    ''' becomes cat box.
    ''' </summary>
    Public Function StripNoiseWords(ByVal s As String) As String
        Dim commonWords As String = "\s?\b(?:about|1|after|2|all|also|3|an|4|and|5|another|6|any|7|are|8|as|9|at|0|be|$|because|been|before|being|between|both|but|by|came|can|come|could|" _
            & "did|do|does|each|else|for|from|get|got|has|had|he|have|her|here|him|himself|his|how|if|in|into|is|it|its|just|like|make|many|me|might|more|most|much|must|my|" _
            & "never|no|now|of|on|only|or|other|our|out|over|re|said|same|see|should|since|so|some|still|such|take|than|that|the|their|them|then|there|these|" _
            & "they|this|those|through|to|too|under|up|use|very|want|was|way|we|well|were|what|when|where|which|while|who|will|with|would|you|your|a|b|c|d|e|" _
            & "f|g|h|i|j|k|l|m|n|o|p|q|r|s|t|u|v|w|x|y|z)\b\s?"
        ' Each match, together with up to one space on each side, is replaced by one space. The \b
        ' anchors keep a listed word from matching inside a longer word, so cannot keeps its can.
        Dim Result As String = Regex.Replace(s, commonWords, " ", RegexOptions.IgnoreCase)
        ' Removing words can leave spaces side by side, as in cat  box, which this step reduces to
        ' a single space.
        Result = Regex.Replace(Result, "\s+", " ")
        Return Result.Trim()
    End Function

#End Region

#Region " IDisposable Support "

    ''' <summary>
    ''' Holds one record per DAO instance. It is shared by every property getter and setter, and
    ''' answers only for the Serial it holds.
    ''' </summary>
    Private DataObj As safemoveInfo = Nothing
    ''' <summary>
    ''' Set by the first Dispose, so later calls skip the cleanup.
    ''' </summary>
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        ' Only the cached record is released, since the class keeps no connection open between
        ' calls. A second call finds disposedValue already set and does nothing.
        If Not Me.disposedValue Then
            DataObj = Nothing
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Do not change or add Overridable to these methods.
    ' Put cleanup code in Dispose(ByVal disposing As Boolean).
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        ' Passes True to mark the call as coming from code rather than from a finalizer.
        ' SuppressFinalize then tells the runtime that this object needs no finalization.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
#End Region
End Class
