' Reads and writes rows of the Items_c1c2_Setup table through ADO.NET. Single rows load by Serial
' into an Items_c1c2_SetupInfo, single columns are updated through indexed properties, and whole
' rows are inserted or updated through SaveData or from a DataTable's row states. Rows are deleted
' singly, by list or by filter. GetDataTable builds each query as text: GetColumnName supplies the
' column list, Getfilters supplies the WHERE text and its parameters, and GetSortQuery supplies
' the ORDER BY. Methods given a transaction run on its connection and leave it open, while the
' others open and dispose their own; the property getters share the DataObj cache that LoadItem
' fills. The final methods add up per-unit price modifiers for an item from rows matching given
' sidetype and sidecode values.
Imports System.Data.SqlClient
Imports System.Text
Imports ElvaTra
Imports System.Text.RegularExpressions
''' <summary>
''' No connection is kept between calls. Every method opens and disposes its own connection or
''' borrows the one behind a passed transaction, so Dispose has only the cached record to release.
''' </summary>
Public Class Items_c1c2_Setup_DAO : Inherits SoftexDAO  : Implements IDisposable
''' <summary>
''' Cache of the last record loaded through LoadItem, changed by the property setters. The
''' property getters return from it only when it holds the Serial they are given.
''' </summary>
Private DataObj As Items_c1c2_SetupInfo = Nothing
Private disposedValue As Boolean = False        ' To detect redundant calls

''' <summary>
''' One member per table column, turned into its SQL name by GetColumnName. NoColumnName maps to an
''' empty name, so a filter can write an operator and value with no column in front of it.
''' </summary>
Public Enum EnumColumns
    Serial
    Itemcode
    SideType
    Sidecode
    BuyPriceModifier
    SellPrice1Modifier
    SellPrice2Modifier
    Sellprice3Modifier
    Sellprice4modifier
    Scode
    Displayorder
    NoColumnName
End Enum
''' <summary>
''' Error_ is 0, which is also the value of a variable of this type that was never assigned.
''' </summary>
Public Enum EnumDeleteItems_c1c2_Setup
    Error_ = 0
    Success = 1
End Enum
''' <summary>
''' Holds one row. Fields that LoadItem or GetListDataObj do not set (NULL columns, or columns that
''' were not selected) keep their zero defaults, so a 0 may mean NULL, not selected, or a stored
''' zero.
''' </summary>
Public Class Items_c1c2_SetupInfo
	Public Serial As Integer
	Public Itemcode As Integer
	Public SideType As Integer
	Public Sidecode As Integer
	Public BuyPriceModifier As Decimal
	Public SellPrice1Modifier As Decimal
	Public SellPrice2Modifier As Decimal
	Public Sellprice3Modifier As Decimal
	Public Sellprice4modifier As Decimal
	Public Scode As Integer
	Public Displayorder As Integer

End Class
''' <summary>
''' One condition for Getfilters. KeyValue must match DataType: a List(Of Integer) for
''' ListOfInteger, a RangeInfo for RangeValues, something CInt accepts for Int, and any value for
''' the rest. Txt values are read through ToString.
''' </summary>
Public Class Criteria
	''' <summary>
	''' Assigning Nothing to an enum field gives the member whose value is 0. For EnumColumns that
	''' is Serial, so a Criteria made with the empty constructor starts on the Serial column.
	''' </summary>
	Public ColName As EnumColumns = Nothing
	Public DataType As SoftexDAO.EnumDataType = Nothing
	Public KeyValue As Object = New Object
	Public Operation As SoftexDAO.EnumOperation = Nothing
	Public ConditionType As SoftexDAO.EnumCondition_And_Or = Nothing
	Public Position As SoftexDAO.EnumConditionPosition = Nothing
	''' <summary>
	''' Read only for Contains filters, where it is passed to GetSearchQuery to choose whether
	''' search words are joined with And or with Or.
	''' </summary>
	Public ContainsType As SoftexDAO.EnumCondition_And_Or
	Public Sub New()
	End Sub
	''' <summary>
	''' The defaults give a condition joined with And, with no brackets, and with And between
	''' Contains words. Even the first filter in a list needs a joiner, because Getfilters writes
	''' its text right after "Serial&lt;&gt;0".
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
''' One ORDER BY entry for GetSortQuery. IsDesc adds " desc"; otherwise the server's ascending
''' default applies.
''' </summary>
Public Class SortColumn
	Public Column As EnumColumns = Nothing
	Public IsDesc As Boolean = False
	Public Sub New(ByVal Col As EnumColumns, Optional ByVal IsDescending As Boolean = False)
		Column = Col
		IsDesc = IsDescending
	End Sub
End Class
Public Sub New(ByVal _ConStr As String, ByVal _DBName As String)
MyBase.New(_ConStr, _DBName)
End Sub
''' <summary>
''' Reads the row with this Serial into a new object and, by default, stores it as the DataObj cache
''' that the property getters read. If no row matches, the object comes back with every field at 0,
''' Serial included. If the query throws, the error is logged, and Nothing is returned and also
''' cached.
''' </summary>
Public Function LoadItem(ByVal Serial As Integer, Optional ByVal UpdateInternalObj As Boolean = True) As Items_c1c2_SetupInfo
	Dim ObjectInformation As New Items_c1c2_SetupInfo
	Using DBCon As New SqlConnection(ConStr)
		' "select *" lets the reader be indexed by column name below. Each name comes from
		' GetColumnName, so a renamed column has to be changed there.
		Using DBComm As New SqlCommand("select * from [Items_c1c2_Setup] where [" & GetColumnName(EnumColumns.Serial) & "]=@Serial", DBCon)
            DBComm.Parameters.AddWithValue("@Serial", Serial)
            Try
                DBCon.Open()
                Dim DBReader As SqlDataReader = DBComm.ExecuteReader()
                If DBReader.Read() Then
                    ' Serial is copied from the argument, not from the row, and only when a row
                    ' was found. Otherwise it stays 0, which is how a caller can tell a missing
                    ' row from a found one.
                    ObjectInformation.Serial = Serial
                    ' A NULL column is skipped and its field keeps the default 0. A non-null value
                    ' is converted from the reader's Object by VB's implicit conversion, so a
                    ' column whose type does not fit the field throws and lands in the catch.
                    If Not IsDBNull(DBReader.Item(GetColumnName(EnumColumns.Itemcode))) Then
                        ObjectInformation.Itemcode = DBReader.Item(GetColumnName(EnumColumns.Itemcode))
                    End If
                    If Not IsDBNull(DBReader.Item(GetColumnName(EnumColumns.SideType))) Then
                        ObjectInformation.SideType = DBReader.Item(GetColumnName(EnumColumns.SideType))
                    End If
                    If Not IsDBNull(DBReader.Item(GetColumnName(EnumColumns.Sidecode))) Then
                        ObjectInformation.Sidecode = DBReader.Item(GetColumnName(EnumColumns.Sidecode))
                    End If
                    If Not IsDBNull(DBReader.Item(GetColumnName(EnumColumns.BuyPriceModifier))) Then
                        ObjectInformation.BuyPriceModifier = DBReader.Item(GetColumnName(EnumColumns.BuyPriceModifier))
                    End If
                    If Not IsDBNull(DBReader.Item(GetColumnName(EnumColumns.SellPrice1Modifier))) Then
                        ObjectInformation.SellPrice1Modifier = DBReader.Item(GetColumnName(EnumColumns.SellPrice1Modifier))
                    End If
                    If Not IsDBNull(DBReader.Item(GetColumnName(EnumColumns.SellPrice2Modifier))) Then
                        ObjectInformation.SellPrice2Modifier = DBReader.Item(GetColumnName(EnumColumns.SellPrice2Modifier))
                    End If
                    If Not IsDBNull(DBReader.Item(GetColumnName(EnumColumns.Sellprice3Modifier))) Then
                        ObjectInformation.Sellprice3Modifier = DBReader.Item(GetColumnName(EnumColumns.Sellprice3Modifier))
                    End If
                    If Not IsDBNull(DBReader.Item(GetColumnName(EnumColumns.Sellprice4modifier))) Then
                        ObjectInformation.Sellprice4modifier = DBReader.Item(GetColumnName(EnumColumns.Sellprice4modifier))
                    End If
                    If Not IsDBNull(DBReader.Item(GetColumnName(EnumColumns.Scode))) Then
                        ObjectInformation.Scode = DBReader.Item(GetColumnName(EnumColumns.Scode))
                    End If
                    If Not IsDBNull(DBReader.Item(GetColumnName(EnumColumns.Displayorder))) Then
                        ObjectInformation.Displayorder = DBReader.Item(GetColumnName(EnumColumns.Displayorder))
                    End If
                End If
                DBReader.Close()
                DBReader = Nothing
                DBCon.Close()
            Catch ex As Exception
                LogError(ex, " :: Items_c1c2_Setup.LoadItem")
                ' With UpdateInternalObj the cache is set to this Nothing as well, so the next
                ' getter call misses the cache and loads again.
                ObjectInformation = Nothing
            End Try
        End Using
    End Using
    If UpdateInternalObj Then DataObj = ObjectInformation
    Return ObjectInformation
End Function

''' <summary>
''' Inserts when Serial is 0 and otherwise updates the row with that Serial, returning the new or
''' the given Serial in a SaveResult. Failures are never rethrown: they are logged and reported as
''' Error_, or as SavedBefore for SQL Server error 2601 (duplicate key in a unique index), with
''' Serial 0. DataObj is not touched, so a cached copy of the same Serial keeps its old values.
''' </summary>
Public Function SaveData(ByVal Serial As Integer, ByVal Itemcode As Integer, ByVal SideType As Integer, ByVal Sidecode As Integer, ByVal BuyPriceModifier As Decimal, ByVal SellPrice1Modifier As Decimal, ByVal SellPrice2Modifier As Decimal, ByVal Sellprice3Modifier As Decimal, ByVal Sellprice4modifier As Decimal, ByVal Scode As Integer, ByVal Displayorder As Integer,Optional ByRef DBTrans As SqlTransaction = Nothing) As SaveResult
	Dim Res As New SaveResult
    Dim DBCon As SqlConnection = Nothing
    Dim sbQry As New StringBuilder
	Dim ExtCon As Boolean = False
    If IsNothing(DBTrans) = True Then
        DBCon = New SqlConnection(ConStr)
    Else
		DBCon = DBTrans.Connection
		ExtCon = True
    End If
	' Serial 0 marks a new row. The server assigns the identity, and the code reads it back
	' through @newcode.
	If Serial=0 Then
		' Example of the finished text: "Insert Into Items_c1c2_Setup
		' ([Itemcode],...,[Displayorder]) Values (@Itemcode,...,@Displayorder) set
		' @newcode=@@identity". The last statement copies the generated identity into the output
		' parameter.
		sbQry.Append("Insert Into Items_c1c2_Setup (").Append("[" & GetColumnName(EnumColumns.Itemcode) & "]").Append(",").Append("[" & GetColumnName(EnumColumns.SideType) & "]").Append(",").Append("[" & GetColumnName(EnumColumns.Sidecode) & "]").Append(",").Append("[" & GetColumnName(EnumColumns.BuyPriceModifier) & "]").Append(",").Append("[" & GetColumnName(EnumColumns.SellPrice1Modifier) & "]").Append(",").Append("[" & GetColumnName(EnumColumns.SellPrice2Modifier) & "]").Append(",").Append("[" & GetColumnName(EnumColumns.Sellprice3Modifier) & "]").Append(",").Append("[" & GetColumnName(EnumColumns.Sellprice4modifier) & "]").Append(",").Append("[" & GetColumnName(EnumColumns.Scode) & "]").Append(",").Append("[" & GetColumnName(EnumColumns.Displayorder) & "]").Append(") Values (@Itemcode,@SideType,@Sidecode,@BuyPriceModifier,@SellPrice1Modifier,@SellPrice2Modifier,@Sellprice3Modifier,@Sellprice4modifier,@Scode,@Displayorder) set @newcode=@@identity")
	Else
		' The update writes every column except Serial, so a caller has to pass all current
		' values, not only the changed ones.
		sbQry.Append("UPDATE Items_c1c2_Setup SET [" & GetColumnName(EnumColumns.Itemcode) & "]= @Itemcode").Append(",").Append("[" & GetColumnName(EnumColumns.SideType) & "]= @SideType").Append(",").Append("[" & GetColumnName(EnumColumns.Sidecode) & "]= @Sidecode").Append(",").Append("[" & GetColumnName(EnumColumns.BuyPriceModifier) & "]= @BuyPriceModifier").Append(",").Append("[" & GetColumnName(EnumColumns.SellPrice1Modifier) & "]= @SellPrice1Modifier").Append(",").Append("[" & GetColumnName(EnumColumns.SellPrice2Modifier) & "]= @SellPrice2Modifier").Append(",").Append("[" & GetColumnName(EnumColumns.Sellprice3Modifier) & "]= @Sellprice3Modifier").Append(",").Append("[" & GetColumnName(EnumColumns.Sellprice4modifier) & "]= @Sellprice4modifier").Append(",").Append("[" & GetColumnName(EnumColumns.Scode) & "]= @Scode").Append(",").Append("[" & GetColumnName(EnumColumns.Displayorder) & "]= @Displayorder where Serial=@Serial")
    End If
    ' The connection is disposed in Finally only when it was created here. A connection taken from
    ' DBTrans still carries the caller's transaction and must stay open.
    Using DBComm As New SqlCommand(sbQry.ToString, DBCon)
        sbQry = Nothing
        DBComm.CommandType = CommandType.Text
		With DBComm.Parameters
			' Both statements get the same parameter set, and each refers only to the names it
			' uses. Parameter names are "@" plus the column name, matching the text built above.
			.AddWithValue("@" & GetColumnName(EnumColumns.Serial), Serial)
			.AddWithValue("@" & GetColumnName(EnumColumns.Itemcode), Itemcode)
			.AddWithValue("@" & GetColumnName(EnumColumns.SideType), SideType)
			.AddWithValue("@" & GetColumnName(EnumColumns.Sidecode), Sidecode)
			.AddWithValue("@" & GetColumnName(EnumColumns.BuyPriceModifier), BuyPriceModifier)
			.AddWithValue("@" & GetColumnName(EnumColumns.SellPrice1Modifier), SellPrice1Modifier)
			.AddWithValue("@" & GetColumnName(EnumColumns.SellPrice2Modifier), SellPrice2Modifier)
			.AddWithValue("@" & GetColumnName(EnumColumns.Sellprice3Modifier), Sellprice3Modifier)
			.AddWithValue("@" & GetColumnName(EnumColumns.Sellprice4modifier), Sellprice4modifier)
			.AddWithValue("@" & GetColumnName(EnumColumns.Scode), Scode)
			.AddWithValue("@" & GetColumnName(EnumColumns.Displayorder), Displayorder)
			' Only the insert assigns this output parameter, so its value is read only when Serial
			' was 0.
			.Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output
		End With
		If ExtCon = True Then
			DBComm.Transaction = DBTrans
		End If
		Try
			If ExtCon = False Then
				DBCon.Open()
			End If
			DBComm.ExecuteNonQuery()
			If Serial=0 Then
				' The ByVal Serial is overwritten here so that the same variable carries the new
				' key into the result.
				Serial = DBComm.Parameters.Item("@newcode").Value
			End If
			If ExtCon = False Then
				DBCon.Close()
			End If
			Res.Finish(Serial, Result.Success)
		Catch ex As SqlException
			LogError(ex, " ::Items_c1c2_Setup.SaveData")
			If ex.Number = 2601 Then
                Res.Finish(0, Result.SavedBefore)
			Else
				Res.Finish(0, Result.Error_)
			End If
		Catch ex As Exception
			LogError(ex, " ::Items_c1c2_Setup.SaveData")
			Res.Finish(0, Result.Error_)
		Finally
			If ExtCon = False Then
				DBCon.Dispose()
			End If
		End Try
	End Using
	Return Res
End Function
''' <summary>
''' Deletes the row with this Serial. A Serial that does not exist still gives Success, because the
''' affected-row count is not checked. Without DBTrans a failure is logged and returned as Error_.
''' Inside a transaction it is logged and a new Exception is thrown, so loops such as
''' DeleteSomeItems and UpdateDataTable stop there. DataObj is not cleared.
''' </summary>
Public Function DeleteItem(ByVal Serial As Integer, Optional ByRef DBTrans As SqlTransaction = Nothing) As EnumDeleteItems_c1c2_Setup
	Dim Res As EnumDeleteItems_c1c2_Setup
	Dim DBCon As SqlConnection = Nothing
	Dim ExtCon As Boolean = False
	If IsNothing(DBTrans) = True Then
		DBCon = New SqlConnection(ConStr)
	Else
		DBCon = DBTrans.Connection
		ExtCon = True
	End If
	Using DBComm As New SqlCommand("DELETE FROM Items_c1c2_Setup WHERE Serial=@Serial", DBCon)
		DBComm.CommandType = CommandType.Text
		With DBComm.Parameters
			.AddWithValue("@Serial", Serial)
		End With
		Try
			' The transaction is attached only when one was passed in; otherwise the local
			' connection is opened.
			If ExtCon Then
				DBComm.Transaction = DBTrans
			Else
				DBCon.Open()
			End If
			DBComm.ExecuteNonQuery()
			If Not ExtCon Then DBCon.Close()
			Res = EnumDeleteItems_c1c2_Setup.Success
		Catch ex As Exception
			LogError(ex, " ::Items_c1c2_Setup.DeleteItem")
			If ExtCon Then
				Throw New Exception
			End If
			Res = EnumDeleteItems_c1c2_Setup.Error_
		Finally
			If Not ExtCon Then DBCon.Dispose()
		End Try
	End Using
	Return Res
End Function
''' <summary>
''' Deletes every Serial in the list inside one transaction: either one begun here and committed
''' after the last delete, or the caller's, which is left open. If any delete fails, a transaction
''' begun here is rolled back, so nothing from the list stays deleted, and False is returned. An
''' empty list deletes nothing and returns True.
''' </summary>
Public Function DeleteSomeItems(ByVal Serials As List(Of Integer), Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean
	Dim Res As Boolean = False
	Dim DBCon As SqlConnection = Nothing
	Dim ExtCon As Boolean = False
	If IsNothing(DBTrans) = True Then
		DBCon = New SqlConnection(ConStr)
	Else
		DBCon = DBTrans.Connection
		ExtCon = True
	End If
	Try
		If Not ExtCon Then
			DBCon.Open()
			' DBTrans is ByRef, so a caller who passed a variable holding Nothing holds this
			' transaction during the call. It is set back to Nothing once committed or rolled back.
			DBTrans = DBCon.BeginTransaction()
		End If
		For Each Serial As Integer In Serials
			' DeleteItem receives a transaction even when it was begun here, so it takes its
			' in-transaction path and throws on failure instead of returning Error_.
			If DeleteItem(Serial, DBTrans) <> EnumDeleteItems_c1c2_Setup.Success Then
				' This also catches a non-Success result, so both kinds of failure reach the
				' rollback in the catch.
				Throw New Exception
			End If
		Next
		If Not ExtCon Then
			DBTrans.Commit()
			DBTrans = Nothing
			DBCon.Close()
		End If
		Res = True
	Catch ex As Exception
		LogError(ex, " ::Items_c1c2_Setup.DeleteSomeItems")
		Res = False
		' A caller's transaction is left for the caller to roll back. Only a transaction begun in
		' this method is rolled back below.
		If ExtCon Then
			Throw New Exception
		End If
		If IsNothing(DBTrans) = False Then DBTrans.Rollback()
		DBTrans = Nothing
		DBCon.Dispose()
	End Try
	Return Res
End Function
''' <summary>
''' Selects the Serials that match Filters through GetDataTable and hands them to the list overload,
''' so all the deletes share one transaction. Filters follow the same rules as in GetDataTable.
''' Filters that are Nothing or empty match every row with a nonzero Serial, which deletes all of
''' them.
''' </summary>
Public Function DeleteSomeItems(ByVal Filters As List(Of Criteria), Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean
	Dim Res As Boolean = False
	Dim Cols As New List(Of EnumColumns)
	Cols.Add(EnumColumns.Serial)
	Dim Serials As New List(Of Integer)
	' No sort, page or grouping is requested. DBTrans is passed so the select runs on the caller's
	' connection and sees that transaction's own uncommitted changes.
	Dim Ds As DataSet = GetDataTable(Cols, Filters, Nothing, 0, Nothing, False, Nothing, DBTrans)
	' GetDataTable returns a DataSet with no tables when its query fails outside a transaction;
	' this line turns that case into False.
	If Ds.Tables.Count = 0 Then Return False
	For Each Row As DataRow In Ds.Tables(0).Rows
		Serials.Add(CInt(Row(GetColumnName(EnumColumns.Serial))))
	Next
	If DeleteSomeItems(Serials, DBTrans) Then
		Res = True
	End If
	Return Res
End Function
''' <summary>
''' Builds one SELECT over Items_c1c2_Setup from the requested columns, filters, grouping and sort,
''' runs it, and returns a DataSet whose tables are renamed d0, d1 and so on. Rows with Serial 0 are
''' always excluded. With RowNumber enabled, the query becomes a numbered CTE: d0 holds the
''' requested page and d1 the total count. On failure the error is logged; with DBTrans a new
''' Exception carrying the error text is thrown, otherwise the DataSet comes back with no tables.
''' </summary>
Public Function GetDataTable(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), Optional ByVal RowNumber As RangeInfo = Nothing, Optional ByVal ResultsCount As Integer = 0, Optional ByVal SortColumns As List(Of SortColumn) = Nothing, Optional ByVal RandomResults As Boolean = False, Optional ByVal GroupBy As List(Of EnumColumns) = Nothing, Optional ByRef DBTrans As SqlTransaction = Nothing) As DataSet
	Dim Sbuild As New StringBuilder
	Dim PList As New List(Of SqlParameter)
	Dim RowNumbering As Boolean = False
	' If RowNumber is Nothing or disabled, a plain select is built and TOP goes straight after
	' "select". In numbered mode TOP goes on the outer select instead.
	If IsNothing(RowNumber) = False AndAlso RowNumber.Enable Then
		RowNumbering = True
	End If
	With Sbuild
		If RowNumbering Then
			.Append("with tbl as (select ")
		Else
			.Append("select ")
			If ResultsCount > 0 Then
				.Append(" top ").Append(ResultsCount).Append(" ")
			End If
		End If
		' A comma follows every column. In plain mode the last one is removed below; in numbered
		' mode it is still needed before Row_number().
		For Each Col As EnumColumns In Cols
			.Append(GetColumnName(Col)).Append(",")
		Next
		If RowNumbering Then
			.Append("Row_number() over ( order by ")
			Dim SortFound As Boolean = True
			If IsNothing(SortColumns) = False Then
				If SortColumns.Count > 0 Then
					' GetSortQuery starts its text with " order by ", which is cut off because the
					' OVER clause has already written "order by". RandomResults adds newid() after
					' the sort keys here. When there are no sort columns, RandomResults has no
					' effect in numbered mode.
					.Append(GetSortQuery(SortColumns, RandomResults).Substring(" order by ".Length))
				Else
					SortFound = False
				End If
			Else
				SortFound = False
			End If
			' Without sort columns, numbering falls back to serial, which EnumColumns contains,
			' unless a group by leaves serial out.
			If Not SortFound Then
				Dim ColNames As String() = [Enum].GetNames(GetType(EnumColumns))
				For Ctr As Integer = 0 To ColNames.Length - 1
					If ColNames(Ctr).ToLower = "serial" AndAlso (IsNothing(GroupBy) OrElse GroupBy.Count = 0 OrElse GroupBy.Contains(EnumColumns.Serial)) Then
						.Append("serial")
						SortFound = True
						Exit For
					End If
				Next
				If Not SortFound Then
					' Reached only when GroupBy is given without Serial; the first requested
					' column then orders the numbering.
					.Append(GetColumnName(Cols(0)))
				End If
			End If
			.Append(") as 'RowNumber'")
		Else
			' Removes the trailing comma left by the column loop.
			.Remove(.Length - 1, 1)
		End If
		' Filters are appended right after "Serial<>0 ", so each one must start with its And/Or
		' joiner for the WHERE clause to parse.
		.Append(" From [Items_c1c2_Setup] where ").Append(GetColumnName(EnumColumns.Serial)).Append("<>0 ")
		' The filter parameters are collected in PList and added to the command once the text is
		' complete.
		.Append(Getfilters(Filters, PList))
		' GroupBy columns are not checked against Cols. SQL Server requires every selected column
		' to be either grouped or aggregated.
		If IsNothing(GroupBy) = False AndAlso GroupBy.Count > 0 Then
			.Append(" Group by ")
			For Each Col As EnumColumns In GroupBy
				.Append(GetColumnName(Col)).Append(",")
			Next
			.Remove(.Length - 1, 1)
		End If
		If Not RowNumbering Then
			' Plain mode puts ORDER BY last. With no sort columns and no random order, nothing is
			' added.
			.Append(GetSortQuery(SortColumns, RandomResults))
		Else
			' Closes the CTE and starts the outer select. The text up to this point is kept as
			' FirstPart so the count query can repeat the same CTE.
			.Append(")select ")
			Dim FirstPart As String = .ToString
			If ResultsCount > 0 Then
				.Append(" top ").Append(ResultsCount)
			End If
			.Append(" * from tbl")
			' Enable is always true at this point, because numbered mode requires it. Example:
			' FromValue 11 and ToValue 20 give "where RowNumber between 11 and 20", which returns
			' rows eleven to twenty of the numbered order.
			If RowNumber.Enable Then
				.Append(" where RowNumber between ").Append(CInt(RowNumber.FromValue)).Append(" and ").Append(CInt(RowNumber.ToValue))
			End If
			.Append(" order by RowNumber")
			' A second statement after the ";" repeats the CTE and counts all of its rows,
			' ignoring both TOP and the page, so the caller gets the page in d0 and the total in
			' d1.
			.Append(";").Append(FirstPart).Append(" count(*) as RowsCount from tbl")
			FirstPart = Nothing
		End If
	End With
	Dim Ds As New DataSet("D")
	Dim DBCon As SqlConnection = Nothing
	' Without a transaction the connection is never opened here, because SqlDataAdapter.Fill opens
	' a closed connection and closes it again. With a transaction the connection is already open.
	If IsNothing(DBTrans) = True Then
		DBCon = New SqlConnection(ConStr)
	Else
		DBCon = DBTrans.Connection
	End If
	Using DBComm As New SqlCommand(Sbuild.ToString, DBCon)
		Sbuild = Nothing
		If PList.Count > 0 Then
			For Each Prm As SqlParameter In PList
				DBComm.Parameters.Add(Prm)
			Next
			PList.Clear()
		End If
		PList = Nothing
		If IsNothing(DBTrans) = False Then
			DBComm.Transaction = DBTrans
		End If
		Using DBAdp As New SqlDataAdapter(DBComm)
			Try
				DBAdp.Fill(Ds)
				' Whatever default names Fill gave the tables, they become d0, d1 and so on, in
				' result order.
				For Ctr As Integer = 0 To Ds.Tables.Count - 1
					Ds.Tables(Ctr).TableName = "d" & Ctr
				Next
			Catch ex As Exception
				LogError(ex, " ::Items_c1c2_Setup.GetDataTable")
				If IsNothing(DBTrans) = False Then
					Throw New Exception(ex.ToString)
				End If
			End Try
		End Using
	End Using
	Return Ds
End Function
''' <summary>
''' Writes a DataTable's changes back to the table. Added rows are inserted and get their new Serial
''' written into the row, Modified rows are updated by PrimaryColumn, and Deleted rows go through
''' DeleteItem; rows in other states are skipped. Only the listed Columns are written, so the
''' DataTable must hold those columns plus PrimaryColumn and Serial. All rows share one transaction;
''' on failure a transaction begun here is rolled back and False is returned, while with a caller's
''' transaction the error is thrown. AcceptChanges is not called, so row states stay as they were.
''' </summary>
Public Function UpdateDataTable(ByRef Tablex As DataTable, ByVal Columns As List(Of EnumColumns), ByVal PrimaryColumn As EnumColumns, Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean
	Dim Res As Boolean
	Dim InsertQry As New StringBuilder("Insert Into Items_c1c2_Setup (")
	Dim UpdateQry As New StringBuilder("Update Items_c1c2_Setup set ")
	Dim ValuesQry As New StringBuilder
	' All three builders are filled in a single pass so that the insert's column list and its
	' VALUES list keep the same order.
	For Each Col As EnumColumns In Columns
		InsertQry.Append("[").Append(GetColumnName(Col)).Append("]").Append(",")
		If ValuesQry.Length <> 0 Then ValuesQry.Append(",")
		ValuesQry.Append("@").Append(GetColumnName(Col))
		UpdateQry.Append(GetColumnName(Col)).Append("=@").Append(GetColumnName(Col)).Append(",")
	Next
	InsertQry.Remove(InsertQry.Length - 1, 1)
	' Example: Columns Itemcode and Scode give "Insert Into Items_c1c2_Setup ([Itemcode],[Scode])
	' values (@Itemcode,@Scode); set @newcode=@@identity".
	InsertQry.Append(") values (").Append(ValuesQry.ToString).Append("); set @newcode=@@identity")
	ValuesQry = Nothing
	UpdateQry.Remove(UpdateQry.Length - 1, 1)
	' Example: the same columns with PrimaryColumn Serial give "Update Items_c1c2_Setup set
	' Itemcode=@Itemcode,Scode=@Scode where Serial=@Serial".
	UpdateQry.Append(" where ").Append(GetColumnName(PrimaryColumn)).Append("=@").Append(GetColumnName(PrimaryColumn))
	Dim DBCon As SqlConnection = Nothing
	Dim ExtCon As Boolean = False
	If IsNothing(DBTrans) = True Then
		DBCon = New SqlConnection(ConStr)
	Else
		DBCon = DBTrans.Connection
		ExtCon = True
	End If
	' One command is reused for every row, with its text and parameters replaced for each row.
	Using DBComm As New SqlCommand("", DBCon)
		Try
			If Not ExtCon Then
				DBCon.Open()
				DBTrans = DBCon.BeginTransaction()
			End If
			' Setting the transaction once before the loop covers both cases, since a local
			' transaction was begun just above when none was passed.
			DBComm.Transaction = DBTrans
			For Each Row As DataRow In Tablex.Rows
				Select Case Row.RowState
					Case DataRowState.Added, DataRowState.Modified
						If Row.RowState = DataRowState.Added Then
							DBComm.CommandText = InsertQry.ToString
						Else
							DBComm.CommandText = UpdateQry.ToString
						End If
						With DBComm.Parameters
							' Clearing the parameters stops the previous row's values and its
							' @newcode from carrying over.
							.Clear()
							For Each Col As EnumColumns In Columns
								.AddWithValue("@" & GetColumnName(Col), Row(GetColumnName(Col)))
							Next
							If Row.RowState = DataRowState.Added Then
								.Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output
							Else
								.AddWithValue("@" & GetColumnName(PrimaryColumn), Row(GetColumnName(PrimaryColumn)))
							End If
						End With
						DBComm.ExecuteNonQuery()
						If Row.RowState = DataRowState.Added Then
							' Writing the new key changes the row, but an Added row stays in the
							' Added state.
							Row(GetColumnName(EnumColumns.Serial)) = DBComm.Parameters("@newcode").Value
						End If
					Case DataRowState.Deleted
						' A deleted row's values can be read only through the Original version,
						' hence the DataRowVersion argument. DeleteItem is given the transaction,
						' so a failure throws and reaches the rollback below.
						DeleteItem(CInt(Row(GetColumnName(EnumColumns.Serial), DataRowVersion.Original)), DBTrans)
				End Select
			Next
			If Not ExtCon Then
				DBTrans.Commit()
				DBTrans = Nothing
				DBCon.Close()
			End If
			Res = True
		Catch ex As Exception
			LogError(ex, " ::Items_c1c2_Setup.UpdateDataTable")
			Res = False
			If ExtCon Then
				Throw New Exception
			End If
			If IsNothing(DBTrans) = False Then DBTrans.Rollback()
			DBTrans = Nothing
			DBCon.Dispose()
		End Try
	End Using
	Return Res
End Function
''' <summary>
''' Runs GetDataTable with the same arguments, with RandomResults off and no transaction, and copies
''' each row into a new Items_c1c2_SetupInfo, filling only the fields named in Cols. With RowNumber
''' enabled, the list covers only the requested page. Any exception, including the one raised when a
''' failed query leaves the DataSet with no tables, is logged and Nothing is returned instead of a
''' partial list.
''' </summary>
Public Function GetListDataObj(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), Optional ByVal RowNumber As RangeInfo = Nothing, Optional ByVal ResultsCount As Integer = 0, Optional ByVal SortColumns As List(Of SortColumn) = Nothing, Optional ByVal GroupBy As List(Of EnumColumns) = Nothing) As List(Of Items_c1c2_SetupInfo)
	Dim Lst As New List(Of Items_c1c2_SetupInfo)
	Try
		For Each Row As DataRow In GetDataTable(Cols, Filters, RowNumber, ResultsCount, SortColumns, False, GroupBy).Tables(0).Rows
			Dim Obj As New Items_c1c2_SetupInfo
			' Looping over Cols rather than the row's columns keeps the extra RowNumber column of
			' a paged result out of the object.
			For Each Col As EnumColumns In Cols
				Select Case Col
					Case EnumColumns.Serial
						If Not IsDBNull(Row(GetColumnName(Col))) Then
							Obj.Serial = Row(GetColumnName(Col))
						End If
					Case EnumColumns.Itemcode
						If Not IsDBNull(Row(GetColumnName(Col))) Then
							Obj.Itemcode = Row(GetColumnName(Col))
						End If
					Case EnumColumns.SideType
						If Not IsDBNull(Row(GetColumnName(Col))) Then
							Obj.SideType = Row(GetColumnName(Col))
						End If
					Case EnumColumns.Sidecode
						If Not IsDBNull(Row(GetColumnName(Col))) Then
							Obj.Sidecode = Row(GetColumnName(Col))
						End If
					Case EnumColumns.BuyPriceModifier
						If Not IsDBNull(Row(GetColumnName(Col))) Then
							Obj.BuyPriceModifier = Row(GetColumnName(Col))
						End If
					Case EnumColumns.SellPrice1Modifier
						If Not IsDBNull(Row(GetColumnName(Col))) Then
							Obj.SellPrice1Modifier = Row(GetColumnName(Col))
						End If
					Case EnumColumns.SellPrice2Modifier
						If Not IsDBNull(Row(GetColumnName(Col))) Then
							Obj.SellPrice2Modifier = Row(GetColumnName(Col))
						End If
					Case EnumColumns.Sellprice3Modifier
						If Not IsDBNull(Row(GetColumnName(Col))) Then
							Obj.Sellprice3Modifier = Row(GetColumnName(Col))
						End If
					Case EnumColumns.Sellprice4modifier
						If Not IsDBNull(Row(GetColumnName(Col))) Then
							Obj.Sellprice4modifier = Row(GetColumnName(Col))
						End If
					Case EnumColumns.Scode
						If Not IsDBNull(Row(GetColumnName(Col))) Then
							Obj.Scode = Row(GetColumnName(Col))
						End If
					Case EnumColumns.Displayorder
						If Not IsDBNull(Row(GetColumnName(Col))) Then
							Obj.Displayorder = Row(GetColumnName(Col))
						End If
				End Select
			Next
			Lst.Add(Obj)
		Next
	Catch ex As Exception
		LogError(ex, " :: Items_c1c2_Setup.GetListDataObj")
		Lst = Nothing
	End Try
	Return Lst
End Function
''' <summary>
''' Builds an Items_c1c2_SetupInfo from the given values without touching the database or the
''' DataObj cache.
''' </summary>
Public Function GetObject(ByVal Serial As Integer, ByVal Itemcode As Integer, ByVal SideType As Integer, ByVal Sidecode As Integer, ByVal BuyPriceModifier As Decimal, ByVal SellPrice1Modifier As Decimal, ByVal SellPrice2Modifier As Decimal, ByVal Sellprice3Modifier As Decimal, ByVal Sellprice4modifier As Decimal, ByVal Scode As Integer, ByVal Displayorder As Integer) As Items_c1c2_SetupInfo
	Dim Obj As New Items_c1c2_SetupInfo
	With Obj
		.Serial = Serial
		.Itemcode = Itemcode
		.SideType = SideType
		.Sidecode = Sidecode
		.BuyPriceModifier = BuyPriceModifier
		.SellPrice1Modifier = SellPrice1Modifier
		.SellPrice2Modifier = SellPrice2Modifier
		.Sellprice3Modifier = Sellprice3Modifier
		.Sellprice4modifier = Sellprice4modifier
		.Scode = Scode
		.Displayorder = Displayorder
	End With
	Return Obj
End Function
#Region "Properties"
#Region "ItemCode Property"
''' <summary>
''' Default property, so dao(serial) reads or writes Itemcode, and each field property below follows
''' the same pattern. The getter returns the cached DataObj value when it holds this Serial;
''' otherwise it loads the row and caches it. The setter writes the column when
''' UpdateDB is True, then updates the cache when UpdateInternalObj is True.
''' </summary>
Default Public Property [Itemcode] (ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
	Get
		' The cache is checked first, so a change made to the table by other code is not seen
		' until the cache is replaced by a LoadItem call.
		If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
			Return DataObj.Itemcode
		Else
			' On a cache miss, LoadItem replaces DataObj with the row for this Serial. CheckLoaded
			' receives that result, which is Nothing when loading failed.
			Return CheckLoaded(LoadItem(Serial), Serial).Itemcode
		End If
	End Get
	Set(ByVal Value As Integer)
		' With UpdateDB False only the cache changes, so getters can return a value the table does
		' not hold.
		If UpdateDB = True Then
			Dim sbQry As New StringBuilder("Update Items_c1c2_Setup set ")
			Dim ColName As String = GetColumnName(EnumColumns.Itemcode)
			' Serial goes into the SQL text as a number, while the value goes through a parameter.
			' Example: Serial 15 gives "Update Items_c1c2_Setup set [Itemcode]=@Itemcode where
			' Serial=15".
			sbQry.Append("[").Append(ColName).Append("]=").Append("@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
			Dim DBCon As SqlConnection = Nothing
			Dim ExtCon As Boolean = False
			If IsNothing(DBTrans) = True Then
				DBCon = New SqlConnection(ConStr)
			Else
				DBCon = DBTrans.Connection
				ExtCon = True
			End If
			Using DBComm As New SqlCommand(sbQry.ToString, DBCon)
				sbQry = Nothing
				DBComm.Parameters.AddWithValue("@" & ColName, Value)
				Try
					If ExtCon Then
						DBComm.Transaction = DBTrans
					Else
						DBCon.Open()
					End If
					DBComm.ExecuteNonQuery()
					If Not ExtCon Then DBCon.Close()
				Catch ex As Exception
					' Inside a caller's transaction the failure is thrown, carried by a new
					' Exception, and not logged here. Without one it is logged and rethrown, so the
					' cache below is not updated.
					If ExtCon Then
						Throw New Exception(ex.Message, ex)
					Else
						LogError(ex, " ::Items_c1c2_Setup.Itemcode")
						Throw
					End If
				Finally
					If Not ExtCon Then DBCon.Dispose()
				End Try
			End Using
		End If
		' The cache changes only when it already holds this Serial; a setter never loads a row.
		If UpdateInternalObj Then
			If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Itemcode = Value
		End If
	End Set
End Property
#End Region
#Region "SideType Property"
Public Property [SideType] (ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
	Get
		' The getter for a Serial not in the cache replaces the cache, so reading two Serials in
		' turn reloads from the table on every call.
		If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
			Return DataObj.SideType
		Else
			Return CheckLoaded(LoadItem(Serial), Serial).SideType
		End If
	End Get
	Set(ByVal Value As Integer)
		If UpdateDB = True Then
			Dim sbQry As New StringBuilder("Update Items_c1c2_Setup set ")
			Dim ColName As String = GetColumnName(EnumColumns.SideType)
			' Example: Serial 7 gives "Update Items_c1c2_Setup set [SideType]=@SideType where
			' Serial=7".
			sbQry.Append("[").Append(ColName).Append("]=").Append("@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
			Dim DBCon As SqlConnection = Nothing
			Dim ExtCon As Boolean = False
			If IsNothing(DBTrans) = True Then
				DBCon = New SqlConnection(ConStr)
			Else
				DBCon = DBTrans.Connection
				ExtCon = True
			End If
			Using DBComm As New SqlCommand(sbQry.ToString, DBCon)
				sbQry = Nothing
				DBComm.Parameters.AddWithValue("@" & ColName, Value)
				Try
					If ExtCon Then
						DBComm.Transaction = DBTrans
					Else
						DBCon.Open()
					End If
					DBComm.ExecuteNonQuery()
					If Not ExtCon Then DBCon.Close()
				Catch ex As Exception
					If ExtCon Then
						Throw New Exception(ex.Message, ex)
					Else
						LogError(ex, " ::Items_c1c2_Setup.SideType")
						Throw
					End If
				Finally
					If Not ExtCon Then DBCon.Dispose()
				End Try
			End Using
		End If
		If UpdateInternalObj Then
			If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.SideType = Value
		End If
	End Set
End Property
#End Region
#Region "Sidecode Property"
''' <summary>
''' Same pattern as Itemcode. The setter's log entries are tagged with ".Sidecode", and its cache
''' update touches only the Sidecode field.
''' </summary>
Public Property [Sidecode] (ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
	Get
		If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
			Return DataObj.Sidecode
		Else
			Return CheckLoaded(LoadItem(Serial), Serial).Sidecode
		End If
	End Get
	Set(ByVal Value As Integer)
		If UpdateDB = True Then
			Dim sbQry As New StringBuilder("Update Items_c1c2_Setup set ")
			Dim ColName As String = GetColumnName(EnumColumns.Sidecode)
			sbQry.Append("[").Append(ColName).Append("]=").Append("@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
			Dim DBCon As SqlConnection = Nothing
			Dim ExtCon As Boolean = False
			If IsNothing(DBTrans) = True Then
				DBCon = New SqlConnection(ConStr)
			Else
				DBCon = DBTrans.Connection
				ExtCon = True
			End If
			Using DBComm As New SqlCommand(sbQry.ToString, DBCon)
				sbQry = Nothing
				DBComm.Parameters.AddWithValue("@" & ColName, Value)
				Try
					If ExtCon Then
						DBComm.Transaction = DBTrans
					Else
						DBCon.Open()
					End If
					DBComm.ExecuteNonQuery()
					If Not ExtCon Then DBCon.Close()
				Catch ex As Exception
					If ExtCon Then
						Throw New Exception(ex.Message, ex)
					Else
						LogError(ex, " ::Items_c1c2_Setup.Sidecode")
						Throw
					End If
				Finally
					If Not ExtCon Then DBCon.Dispose()
				End Try
			End Using
		End If
		If UpdateInternalObj Then
			If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Sidecode = Value
		End If
	End Set
End Property
#End Region
#Region "BuyPriceModifier Property"
''' <summary>
''' Same pattern as Itemcode, with a Decimal value. AddWithValue takes the parameter type from the
''' Decimal it is given.
''' </summary>
Public Property [BuyPriceModifier] (ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Decimal
	Get
		If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
			Return DataObj.BuyPriceModifier
		Else
			Return CheckLoaded(LoadItem(Serial), Serial).BuyPriceModifier
		End If
	End Get
	Set(ByVal Value As Decimal)
		If UpdateDB = True Then
			Dim sbQry As New StringBuilder("Update Items_c1c2_Setup set ")
			Dim ColName As String = GetColumnName(EnumColumns.BuyPriceModifier)
			' Example: Serial 3 with Value 2.5 sends "Update Items_c1c2_Setup set
			' [BuyPriceModifier]=@BuyPriceModifier where Serial=3", with @BuyPriceModifier set to
			' 2.5.
			sbQry.Append("[").Append(ColName).Append("]=").Append("@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
			Dim DBCon As SqlConnection = Nothing
			Dim ExtCon As Boolean = False
			If IsNothing(DBTrans) = True Then
				DBCon = New SqlConnection(ConStr)
			Else
				DBCon = DBTrans.Connection
				ExtCon = True
			End If
			Using DBComm As New SqlCommand(sbQry.ToString, DBCon)
				sbQry = Nothing
				DBComm.Parameters.AddWithValue("@" & ColName, Value)
				Try
					If ExtCon Then
						DBComm.Transaction = DBTrans
					Else
						DBCon.Open()
					End If
					DBComm.ExecuteNonQuery()
					If Not ExtCon Then DBCon.Close()
				Catch ex As Exception
					If ExtCon Then
						Throw New Exception(ex.Message, ex)
					Else
						LogError(ex, " ::Items_c1c2_Setup.BuyPriceModifier")
						Throw
					End If
				Finally
					If Not ExtCon Then DBCon.Dispose()
				End Try
			End Using
		End If
		If UpdateInternalObj Then
			If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.BuyPriceModifier = Value
		End If
	End Set
End Property
#End Region
#Region "SellPrice1Modifier Property"
''' <summary>
''' Same pattern as Itemcode, for the SellPrice1Modifier column, which
''' Get_andCalculate_PriceModifier_PerUnit reads when the price type is Sellprice.
''' </summary>
Public Property [SellPrice1Modifier] (ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Decimal
	Get
		If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
			Return DataObj.SellPrice1Modifier
		Else
			Return CheckLoaded(LoadItem(Serial), Serial).SellPrice1Modifier
		End If
	End Get
	Set(ByVal Value As Decimal)
		If UpdateDB = True Then
			Dim sbQry As New StringBuilder("Update Items_c1c2_Setup set ")
			Dim ColName As String = GetColumnName(EnumColumns.SellPrice1Modifier)
			sbQry.Append("[").Append(ColName).Append("]=").Append("@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
			Dim DBCon As SqlConnection = Nothing
			Dim ExtCon As Boolean = False
			If IsNothing(DBTrans) = True Then
				DBCon = New SqlConnection(ConStr)
			Else
				DBCon = DBTrans.Connection
				ExtCon = True
			End If
			Using DBComm As New SqlCommand(sbQry.ToString, DBCon)
				sbQry = Nothing
				DBComm.Parameters.AddWithValue("@" & ColName, Value)
				Try
					If ExtCon Then
						DBComm.Transaction = DBTrans
					Else
						DBCon.Open()
					End If
					DBComm.ExecuteNonQuery()
					If Not ExtCon Then DBCon.Close()
				Catch ex As Exception
					If ExtCon Then
						Throw New Exception(ex.Message, ex)
					Else
						LogError(ex, " ::Items_c1c2_Setup.SellPrice1Modifier")
						Throw
					End If
				Finally
					If Not ExtCon Then DBCon.Dispose()
				End Try
			End Using
		End If
		If UpdateInternalObj Then
			If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.SellPrice1Modifier = Value
		End If
	End Set
End Property
#End Region
#Region "SellPrice2Modifier Property"
''' <summary>
''' Same pattern as Itemcode, for the SellPrice2Modifier column.
''' </summary>
Public Property [SellPrice2Modifier] (ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Decimal
	Get
		If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
			Return DataObj.SellPrice2Modifier
		Else
			Return CheckLoaded(LoadItem(Serial), Serial).SellPrice2Modifier
		End If
	End Get
	Set(ByVal Value As Decimal)
		If UpdateDB = True Then
			Dim sbQry As New StringBuilder("Update Items_c1c2_Setup set ")
			Dim ColName As String = GetColumnName(EnumColumns.SellPrice2Modifier)
			sbQry.Append("[").Append(ColName).Append("]=").Append("@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
			Dim DBCon As SqlConnection = Nothing
			Dim ExtCon As Boolean = False
			If IsNothing(DBTrans) = True Then
				DBCon = New SqlConnection(ConStr)
			Else
				DBCon = DBTrans.Connection
				ExtCon = True
			End If
			Using DBComm As New SqlCommand(sbQry.ToString, DBCon)
				sbQry = Nothing
				DBComm.Parameters.AddWithValue("@" & ColName, Value)
				Try
					If ExtCon Then
						DBComm.Transaction = DBTrans
					Else
						DBCon.Open()
					End If
					DBComm.ExecuteNonQuery()
					If Not ExtCon Then DBCon.Close()
				Catch ex As Exception
					If ExtCon Then
						Throw New Exception(ex.Message, ex)
					Else
						LogError(ex, " ::Items_c1c2_Setup.SellPrice2Modifier")
						Throw
					End If
				Finally
					If Not ExtCon Then DBCon.Dispose()
				End Try
			End Using
		End If
		If UpdateInternalObj Then
			If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.SellPrice2Modifier = Value
		End If
	End Set
End Property
#End Region
#Region "Sellprice3Modifier Property"
''' <summary>
''' Same pattern as Itemcode. The column name is written exactly as GetColumnName returns it,
''' "Sellprice3Modifier".
''' </summary>
Public Property [Sellprice3Modifier] (ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Decimal
	Get
		If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
			Return DataObj.Sellprice3Modifier
		Else
			Return CheckLoaded(LoadItem(Serial), Serial).Sellprice3Modifier
		End If
	End Get
	Set(ByVal Value As Decimal)
		If UpdateDB = True Then
			Dim sbQry As New StringBuilder("Update Items_c1c2_Setup set ")
			Dim ColName As String = GetColumnName(EnumColumns.Sellprice3Modifier)
			sbQry.Append("[").Append(ColName).Append("]=").Append("@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
			Dim DBCon As SqlConnection = Nothing
			Dim ExtCon As Boolean = False
			If IsNothing(DBTrans) = True Then
				DBCon = New SqlConnection(ConStr)
			Else
				DBCon = DBTrans.Connection
				ExtCon = True
			End If
			Using DBComm As New SqlCommand(sbQry.ToString, DBCon)
				sbQry = Nothing
				DBComm.Parameters.AddWithValue("@" & ColName, Value)
				Try
					If ExtCon Then
						DBComm.Transaction = DBTrans
					Else
						DBCon.Open()
					End If
					DBComm.ExecuteNonQuery()
					If Not ExtCon Then DBCon.Close()
				Catch ex As Exception
					If ExtCon Then
						Throw New Exception(ex.Message, ex)
					Else
						LogError(ex, " ::Items_c1c2_Setup.Sellprice3Modifier")
						Throw
					End If
				Finally
					If Not ExtCon Then DBCon.Dispose()
				End Try
			End Using
		End If
		If UpdateInternalObj Then
			If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Sellprice3Modifier = Value
		End If
	End Set
End Property
#End Region
#Region "Sellprice4modifier Property"
''' <summary>
''' Same pattern as Itemcode. The column name keeps its lower-case "modifier", as GetColumnName
''' returns it.
''' </summary>
Public Property [Sellprice4modifier] (ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Decimal
	Get
		If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
			Return DataObj.Sellprice4modifier
		Else
			Return CheckLoaded(LoadItem(Serial), Serial).Sellprice4modifier
		End If
	End Get
	Set(ByVal Value As Decimal)
		If UpdateDB = True Then
			Dim sbQry As New StringBuilder("Update Items_c1c2_Setup set ")
			Dim ColName As String = GetColumnName(EnumColumns.Sellprice4modifier)
			sbQry.Append("[").Append(ColName).Append("]=").Append("@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
			Dim DBCon As SqlConnection = Nothing
			Dim ExtCon As Boolean = False
			If IsNothing(DBTrans) = True Then
				DBCon = New SqlConnection(ConStr)
			Else
				DBCon = DBTrans.Connection
				ExtCon = True
			End If
			Using DBComm As New SqlCommand(sbQry.ToString, DBCon)
				sbQry = Nothing
				DBComm.Parameters.AddWithValue("@" & ColName, Value)
				Try
					If ExtCon Then
						DBComm.Transaction = DBTrans
					Else
						DBCon.Open()
					End If
					DBComm.ExecuteNonQuery()
					If Not ExtCon Then DBCon.Close()
				Catch ex As Exception
					If ExtCon Then
						Throw New Exception(ex.Message, ex)
					Else
						LogError(ex, " ::Items_c1c2_Setup.Sellprice4modifier")
						Throw
					End If
				Finally
					If Not ExtCon Then DBCon.Dispose()
				End Try
			End Using
		End If
		If UpdateInternalObj Then
			If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Sellprice4modifier = Value
		End If
	End Set
End Property
#End Region
#Region "Scode Property"
''' <summary>
''' Same pattern as Itemcode, for the Scode column.
''' </summary>
Public Property [Scode] (ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
	Get
		If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
			Return DataObj.Scode
		Else
			Return CheckLoaded(LoadItem(Serial), Serial).Scode
		End If
	End Get
	Set(ByVal Value As Integer)
		If UpdateDB = True Then
			Dim sbQry As New StringBuilder("Update Items_c1c2_Setup set ")
			Dim ColName As String = GetColumnName(EnumColumns.Scode)
			sbQry.Append("[").Append(ColName).Append("]=").Append("@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
			Dim DBCon As SqlConnection = Nothing
			Dim ExtCon As Boolean = False
			If IsNothing(DBTrans) = True Then
				DBCon = New SqlConnection(ConStr)
			Else
				DBCon = DBTrans.Connection
				ExtCon = True
			End If
			Using DBComm As New SqlCommand(sbQry.ToString, DBCon)
				sbQry = Nothing
				DBComm.Parameters.AddWithValue("@" & ColName, Value)
				Try
					If ExtCon Then
						DBComm.Transaction = DBTrans
					Else
						DBCon.Open()
					End If
					DBComm.ExecuteNonQuery()
					If Not ExtCon Then DBCon.Close()
				Catch ex As Exception
					If ExtCon Then
						Throw New Exception(ex.Message, ex)
					Else
						LogError(ex, " ::Items_c1c2_Setup.Scode")
						Throw
					End If
				Finally
					If Not ExtCon Then DBCon.Dispose()
				End Try
			End Using
		End If
		If UpdateInternalObj Then
			If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Scode = Value
		End If
	End Set
End Property
#End Region
#Region "Displayorder Property"
''' <summary>
''' Same pattern as Itemcode, for the Displayorder column.
''' </summary>
Public Property [Displayorder] (ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
	Get
		If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
			Return DataObj.Displayorder
		Else
			Return CheckLoaded(LoadItem(Serial), Serial).Displayorder
		End If
	End Get
	Set(ByVal Value As Integer)
		If UpdateDB = True Then
			Dim sbQry As New StringBuilder("Update Items_c1c2_Setup set ")
			Dim ColName As String = GetColumnName(EnumColumns.Displayorder)
			' Example: Serial 9 gives "Update Items_c1c2_Setup set [Displayorder]=@Displayorder
			' where Serial=9".
			sbQry.Append("[").Append(ColName).Append("]=").Append("@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
			Dim DBCon As SqlConnection = Nothing
			Dim ExtCon As Boolean = False
			If IsNothing(DBTrans) = True Then
				DBCon = New SqlConnection(ConStr)
			Else
				DBCon = DBTrans.Connection
				ExtCon = True
			End If
			Using DBComm As New SqlCommand(sbQry.ToString, DBCon)
				sbQry = Nothing
				DBComm.Parameters.AddWithValue("@" & ColName, Value)
				Try
					If ExtCon Then
						DBComm.Transaction = DBTrans
					Else
						DBCon.Open()
					End If
					DBComm.ExecuteNonQuery()
					If Not ExtCon Then DBCon.Close()
				Catch ex As Exception
					If ExtCon Then
						Throw New Exception(ex.Message, ex)
					Else
						LogError(ex, " ::Items_c1c2_Setup.Displayorder")
						Throw
					End If
				Finally
					If Not ExtCon Then DBCon.Dispose()
				End Try
			End Using
		End If
		If UpdateInternalObj Then
			If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Displayorder = Value
		End If
	End Set
End Property
#End Region
#End Region
''' <summary>
''' Every column and parameter name in this class comes from here, and each "@" parameter is named
''' after the returned text, so a change here changes both. NoColumnName gives an empty string. Case
''' Else returns the member's text, or a number for an undefined value cast to EnumColumns.
''' </summary>
Public Function GetColumnName(ByVal Col As EnumColumns) As String
	Select Case Col
		Case EnumColumns.Serial
			Return "Serial"
		Case EnumColumns.Itemcode
			Return "Itemcode"
		Case EnumColumns.SideType
			Return "SideType"
		Case EnumColumns.Sidecode
			Return "Sidecode"
		Case EnumColumns.BuyPriceModifier
			Return "BuyPriceModifier"
		Case EnumColumns.SellPrice1Modifier
			Return "SellPrice1Modifier"
		Case EnumColumns.SellPrice2Modifier
			Return "SellPrice2Modifier"
		Case EnumColumns.Sellprice3Modifier
			Return "Sellprice3Modifier"
		Case EnumColumns.Sellprice4modifier
			Return "Sellprice4modifier"
		Case EnumColumns.Scode
			Return "Scode"
		Case EnumColumns.Displayorder
			Return "Displayorder"
		Case EnumColumns.NoColumnName
			Return ""
		Case Else
			Return Col.ToString
	End Select
End Function
''' <summary>
''' Returns an empty string when there is nothing to sort by. Example: Displayorder descending with
''' RandomResults gives " order by [Displayorder] desc,newid()", and RandomResults alone gives "
''' order by newid() ". The leading space lets callers append the text directly.
''' </summary>
Private Function GetSortQuery(ByVal SortCols As List(Of SortColumn), Optional ByVal RandomResults As Boolean = False) As String
	Dim Sbuild As New StringBuilder
	With Sbuild
		If IsNothing(SortCols) = False AndAlso SortCols.Count > 0 Then
			.Append(" order by ")
			For Each SC As SortColumn In SortCols
				.Append("[").Append(GetColumnName(SC.Column)).Append("]").Append(IIf(SC.IsDesc, " desc", "")).Append(",")
			Next
			.Remove(.Length - 1, 1)
		End If
		If RandomResults Then
			If Sbuild.Length > 0 Then
				.Append(",").Append("newid()")
			Else
				.Append(" order by newid() ")
			End If
		End If
	End With
	Return Sbuild.ToString
End Function
''' <summary>
''' Turns Filters into SQL appended after the WHERE clause, adding value parameters to PList. Each
''' condition writes its And/Or first, then an opening bracket, the column, the operator and the
''' value, then a closing bracket. Empty_ writes no joiner. A RangeValues filter whose range is
''' disabled is skipped whole, joiner and brackets included, so a bracket must not sit on a filter
''' that can be skipped.
''' </summary>
Private Function Getfilters(ByVal Filters As List(Of Criteria), ByRef PList As List(Of SqlParameter)) As String
	Dim Sbuild As New StringBuilder
	If IsNothing(Filters) = False Then
		With Sbuild
			Dim ApplyFilter As Boolean
			ApplyFilter = True
			For Each FItm As Criteria In Filters
				ApplyFilter = True
				If FItm.DataType = SoftexDAO.EnumDataType.RangeValues AndAlso IsNothing(FItm.KeyValue) = False Then
					ApplyFilter = CType(FItm.KeyValue, RangeInfo).Enable
				End If
				If ApplyFilter Then
					Select Case FItm.ConditionType
						Case EnumCondition_And_Or.And_
							.Append(" and ")
						Case EnumCondition_And_Or.OR_
							.Append(" or ")
						Case EnumCondition_And_Or.Empty_
					End Select
					Select Case FItm.Position
						Case EnumConditionPosition.OpenBracket
							.Append("(")
					End Select
					' Contains is written as a call: the name from GetOperation, then "(", the
					' column, ", ", the value, and the ")" added further down.
					Select Case FItm.Operation
						Case SoftexDAO.EnumOperation.Contains
							.Append(GetOperation(FItm.Operation)).Append("(")
					End Select
					' NoColumnName writes no column, and its parameters are named "@" plus an
					' empty name plus the index. For example, the first parameter becomes "@0".
					If FItm.ColName <> EnumColumns.NoColumnName Then .Append(GetColumnName(FItm.ColName))
					Select Case FItm.Operation
						Case EnumOperation.Contains
							.Append(", ")
						' NO_Operation writes no operator, which leaves the column directly in
						' front of the value.
						Case EnumOperation.NO_Operation
						Case Else
							.Append(GetOperation(FItm.Operation))
					End Select
					Select Case FItm.DataType
						' Txt values are sent as text through ToString. With Contains, the text is
						' first rewritten into search words by GetSearchQuery.
						Case SoftexDAO.EnumDataType.Txt
							Select Case FItm.Operation
								Case EnumOperation.Contains
									' The parameter is named after the column and numbered by its
									' place in PList, so one call can hold several text filters
									' per column.
									PList.Add(New SqlParameter("@" & GetColumnName(FItm.ColName) & PList.Count, GetSearchQuery(FItm.KeyValue.ToString, FItm.ContainsType)))
								Case Else
									PList.Add(New SqlParameter("@" & GetColumnName(FItm.ColName) & PList.Count, FItm.KeyValue.ToString))
							End Select
							' PList.Count - 1 is the index just used in the parameter's name.
							' Example: with two parameters already in PList, a Txt filter on Scode
							' adds @Scode2 and writes "@Scode2".
							.Append("@").Append(GetColumnName(FItm.ColName)).Append(PList.Count - 1)
						' List and Int values go into the SQL text as written, not as parameters.
						' Range bounds and other values get parameters named as the Txt ones, so a
						' range gives "@Itemcode0 And @Itemcode1" after the operator.
						Case SoftexDAO.EnumDataType.ListOfInteger
							.Append(GetSerialsStrFromList(CType(FItm.KeyValue, List(Of Integer))))
						Case SoftexDAO.EnumDataType.Int
							.Append(CInt(FItm.KeyValue))
						Case SoftexDAO.EnumDataType.RangeValues
                            ' Always true here, because a disabled range is skipped before any of
                            ' its text is written.
                            If ApplyFilter Then
                                Dim RInfo As RangeInfo = CType(FItm.KeyValue, RangeInfo)
                                PList.Add(New SqlParameter("@" & GetColumnName(FItm.ColName) & PList.Count, RInfo.FromValue))
                                PList.Add(New SqlParameter("@" & GetColumnName(FItm.ColName) & PList.Count, RInfo.ToValue))
                                Sbuild.Append("@").Append(GetColumnName(FItm.ColName)).Append(PList.Count - 2).Append(" And @").Append(GetColumnName(FItm.ColName)).Append(PList.Count - 1)
                                RInfo = Nothing
                            End If
						' No_DATA writes no value and adds no parameter.
						Case SoftexDAO.EnumDataType.No_DATA
						Case Else
							PList.Add(New SqlParameter("@" & GetColumnName(FItm.ColName) & PList.Count, FItm.KeyValue))
							.Append("@").Append(GetColumnName(FItm.ColName)).Append(PList.Count - 1)
					End Select
					Select Case FItm.Operation
						Case EnumOperation.Contains
							.Append(")")
					End Select
					Select Case FItm.Position
						Case EnumConditionPosition.CloseBracket
							.Append(")")
					End Select
				End If
			Next
		End With
	End If
	Return Sbuild.ToString
End Function
''' <summary>
''' Turns a phrase into a search condition for Contains. Words are joined by " And " or " Or "
''' according to ContainsType. A word holding an odd number of quotes toggles phrase mode, in which
''' words are joined by " near " instead. Example: red blue with And_ gives "red And blue"; the same
''' two words in quotes give "red near blue" with the quotes kept.
''' </summary>
Private Function GetSearchQuery(ByVal Str As String, Optional ByVal ContainsType As EnumCondition_And_Or = EnumCondition_And_Or.And_) As String
	Dim SBuild As New StringBuilder
	With SBuild
		' Splitting on spaces with empty entries removed treats a run of spaces as one. An empty
		' or all-space Str gives an empty result.
		Dim SArr As String() = Str.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
		Dim ctr As Integer = 0
		Dim Near As Boolean = False
        For ctr = 0 To SArr.Length - 1
            If ctr = 0 Then
            ElseIf Near = True Then
                ' No " near " is written next to a word that is a lone quote, so the quote sticks
                ' to its neighbour. Example: the words ", red, blue, " in phrase mode give the
                ' text "red near blue" with each quote directly against its word.
                If Not (SArr(ctr - 1) = """") And Not (SArr(ctr) = """") Then
                    .Append(" near ")
                End If
            Else
                ' A ContainsType of Empty_ writes no joiner, so the words run together.
                Select Case ContainsType
                    Case EnumCondition_And_Or.And_
                        .Append(" And ")
                    Case EnumCondition_And_Or.OR_
                        .Append(" Or ")
                End Select
            End If
            ' The quotes in a word are counted by comparing its length with and without them. An
            ' odd count switches phrase mode on or off, and the word itself still gets the joiner
            ' chosen before the switch.
            If (SArr(ctr).Length - SArr(ctr).Replace("""", "").Length) Mod 2 = 1 Then
				If Near = True Then
					Near = False
				Else
					Near = True
				End If
			End If
			.Append(SArr(ctr))
		Next
	End With
	Return SBuild.ToString
End Function
''' <summary>
''' Replaces each listed word, single letter or digit, together with up to one space on each side,
''' with a space; then it collapses whitespace and trims. Matching ignores case and needs word
''' boundaries. Example: "Find the red car" becomes "Find red car", while "theory" is kept whole.
''' </summary>
Public Function StripNoiseWords(ByVal s As String) As String
    Const noiseWords As String = "\s?\b(?:about|1|after|2|all|also|3|an|4|and|5|another|6|any|7|are|8|as|9|at|0|be|$|because|been|before|being|between|both|but|by|came|can|come|could|did|do|does|each|else|for|from|get|got|has|had|he|have|her|here|him|himself|his|how|if|in|into|is|it|its|just|like|make|many|me|might|more|most|much|must|my|never|no|now|of|on|only|or|other|our|out|over|re|said|same|see|should|since|so|some|still|such|take|than|that|the|their|them|then|there|these|they|this|those|through|to|too|under|up|use|very|want|was|way|we|well|were|what|when|where|which|while|who|will|with|would|you|your|a|b|c|d|e|f|g|h|i|j|k|l|m|n|o|p|q|r|s|t|u|v|w|x|y|z)\b\s?"
    ' Remove noise words from query
    Dim query As String = Regex.Replace(s, noiseWords, " ", RegexOptions.IgnoreCase)
    ' tidy up whitespace    
    query = Regex.Replace(query, "\s+", " ")
    Return query.Trim()
End Function
' IDisposable
Protected Overridable Sub Dispose(ByVal disposing As Boolean)
    ' Only the cached record is released. After the first call, disposedValue makes later calls
    ' skip the clearing.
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

    ''' <summary>
    ''' Deletes every row for the item with the given SideType inside the caller's transaction.
    ''' DbTrans_ must not be Nothing. Errors are not caught here, so rolling back is the caller's
    ''' job. The enum is sent as its underlying number, and DataObj is not cleared.
    ''' </summary>
    Public Sub DeleteRecordsInTrans_NoExHandling(ByVal ItemCode_ As Integer, ByVal SideType_ As SystemEnums.EnumEntityType, ByVal DbTrans_ As SqlClient.SqlTransaction)
        Using DBComm As New SqlCommand("delete from items_c1c2_setup where itemcode=@itemcode and sidetype=@sidetype", DbTrans_.Connection, DbTrans_)
            With DBComm.Parameters
                .AddWithValue("@itemcode", ItemCode_)
                .AddWithValue("@sidetype", SideType_)
            End With
            DBComm.ExecuteNonQuery()
        End Using
    End Sub
    ''' <summary>
    ''' Loads the sidetype, sidecode and five modifier columns of every row for one item into a
    ''' table named "d", with a configurable command timeout. If the query fails, the error is
    ''' logged and Nothing is returned. The adapter opens and closes DbCon itself.
    ''' </summary>
    Public Function GetQuickItemSetup_C1C2(ByVal ItemCode_ As Integer, Optional ByVal TimeOutInSeconds_ As Integer = 30) As DataTable

        Using DbCon As New SqlConnection(ConStr)
            Try
                Using DbAdp As New SqlDataAdapter("select sidetype,sidecode,buypricemodifier,sellprice1modifier,sellprice2modifier,sellprice3modifier,sellprice4modifier from items_c1c2_setup where itemcode=@itemcode", DbCon)
                    With DbAdp.SelectCommand
                        .CommandTimeout = TimeOutInSeconds_
                        With .Parameters
                            .AddWithValue("@itemcode", ItemCode_)
                        End With
                    End With
                    Dim Tb As New DataTable("d")
                    DbAdp.Fill(Tb)
                    Return Tb
                End Using
            Catch ex As Exception
                LogError(ex, "Items_c1c2_Setup_DAO.GetQuickItemSetup_C1C2 , Partial")
                Return Nothing
            End Try
        End Using

    End Function

    ''' <summary>
    ''' Sums the modifier chosen by PriceType_ from at most two rows of the item: the first row with
    ''' sidetype ItemMoves_C1 and sidecode C1_, and the first with sidetype ItemMoves_C2 and
    ''' sidecode C2_. A code of 0 skips its lookup, and a missing row adds nothing. Example: buy
    ''' modifiers of 1.50 and 0.25 with Buyprice give 1.75. A PriceType_ other than the five price
    ''' columns gives 0.
    ''' </summary>
    Public Function Get_andCalculate_PriceModifier_PerUnit(ByVal ItemCode_ As Integer, ByVal C1_ As Integer, ByVal C2_ As Integer, ByVal PriceType_ As items_DAO.EnumColumns, Optional ByVal HandleExceptionsInside_ As Boolean = True, Optional ByVal TimeOutInSeconds_ As Integer = 30) As Decimal
        Try
            Dim Modifier As Decimal = 0.0
            'Get Setups.. to calculate prices..
            Using Setups As DataTable = GetQuickItemSetup_C1C2(ItemCode_, TimeOutInSeconds_)
                ' An item with no setup rows leaves the result at 0.
                If Setups.Rows.Count > 0 Then
                    If C1_ <> 0 Then
                        'Apply C1 Modifier..
                        Setups.DefaultView.RowFilter = "sidetype=" & SystemEnums.EnumEntityType.ItemMoves_C1 & " and sidecode=" & C1_
                        If Setups.DefaultView.Count > 0 Then
                            Select Case PriceType_
                                Case items_DAO.EnumColumns.Buyprice
                                    ' A NULL modifier in the matched row cannot be added to a
                                    ' Decimal, so the conversion throws and the catch decides the
                                    ' result.
                                    Modifier += Setups.DefaultView(0).Item(GetColumnName(EnumColumns.BuyPriceModifier))
                                Case items_DAO.EnumColumns.Sellprice
                                    Modifier += Setups.DefaultView(0).Item(GetColumnName(EnumColumns.SellPrice1Modifier))
                                Case items_DAO.EnumColumns.Sellprice2
                                    Modifier += Setups.DefaultView(0).Item(GetColumnName(EnumColumns.SellPrice2Modifier))
                                Case items_DAO.EnumColumns.Sellprice3
                                    Modifier += Setups.DefaultView(0).Item(GetColumnName(EnumColumns.Sellprice3Modifier))
                                Case items_DAO.EnumColumns.Sellprice4
                                    Modifier += Setups.DefaultView(0).Item(GetColumnName(EnumColumns.Sellprice4modifier))
                            End Select
                        End If
                    End If
                    If C2_ <> 0 Then
                        'Apply C2 Modifier..
                        Setups.DefaultView.RowFilter = "sidetype=" & SystemEnums.EnumEntityType.ItemMoves_C2 & " and sidecode=" & C2_
                        If Setups.DefaultView.Count > 0 Then
                            Select Case PriceType_
                                Case items_DAO.EnumColumns.Buyprice
                                    Modifier += Setups.DefaultView(0).Item(GetColumnName(EnumColumns.BuyPriceModifier))
                                Case items_DAO.EnumColumns.Sellprice
                                    Modifier += Setups.DefaultView(0).Item(GetColumnName(EnumColumns.SellPrice1Modifier))
                                Case items_DAO.EnumColumns.Sellprice2
                                    Modifier += Setups.DefaultView(0).Item(GetColumnName(EnumColumns.SellPrice2Modifier))
                                Case items_DAO.EnumColumns.Sellprice3
                                    Modifier += Setups.DefaultView(0).Item(GetColumnName(EnumColumns.Sellprice3Modifier))
                                Case items_DAO.EnumColumns.Sellprice4
                                    Modifier += Setups.DefaultView(0).Item(GetColumnName(EnumColumns.Sellprice4modifier))
                            End Select
                        End If
                    End If
                End If
            End Using
            Return Modifier
        Catch ex As Exception
            LogError(ex, "Items_c1c2_Setup_DAO.Get_andCalculate_PriceModifier_PerUnit , Partial")
            ' With HandleExceptionsInside_ True, callers cannot tell a failure from a real sum of
            ' 0, because both return 0.
            If HandleExceptionsInside_ = True Then
                Return 0.0
            Else
                ' Only the item code goes into the message; the original error has already been
                ' logged above.
                Throw New Exception("Unable to Retreive C1C2 Setup Record for item: " & ItemCode_)
            End If
        End Try

    End Function


    ''' <summary>
    ''' Returns sidecode and sidetype for every row of the item with a nonzero Serial, as table d0
    ''' from GetDataTable; callers apply their own row filters afterwards. The Int filter writes the
    ''' item code into the SQL text and is joined with And after "Serial&lt;&gt;0". If the query
    ''' fails, the DataSet has no tables and Tables(0) throws to the caller.
    ''' </summary>
    Public Function GetQuickC1C2Setup_For_SpecificItem_NoExceptionHandling(ByVal ItemCode_ As Integer) As System.Data.DataTable
        'Gets All Records.. Check the Rowfilter Later..
        Dim Cols As New List(Of EnumColumns)
        Dim Crit As New List(Of Criteria)
        With Cols
            .Add(EnumColumns.Sidecode)
            .Add(EnumColumns.SideType)
        End With
        With Crit
            .Add(New Criteria(EnumColumns.Itemcode, SoftexDAO.EnumDataType.Int, ItemCode_, SoftexDAO.EnumOperation.Equal))
        End With
        Return GetDataTable(Cols, Crit).Tables(0)
    End Function

    ''' <summary>
    ''' Returns True only when the item has both a row with sidetype ItemMoves_C1 and sidecode C1_
    ''' and a row with sidetype ItemMoves_C2 and sidecode C2_. Unlike the price calculation, a code
    ''' of 0 is looked up like any other value and needs a row with sidecode 0. Exceptions pass
    ''' through to the caller.
    ''' </summary>
    Public Function Validate_ItemHas_C1C2_SetupRecord_NoExceptionHandling(ByVal ItemCode_ As Integer, ByVal C1_ As Integer, ByVal C2_ As Integer) As Boolean

        Using SetupRecords As System.Data.DataTable = GetQuickC1C2Setup_For_SpecificItem_NoExceptionHandling(ItemCode_)
            Dim DV As DataView = SetupRecords.DefaultView

            ' The first missing match returns False at once, and Using still disposes the table on
            ' that path.
            DV.RowFilter = "sidetype=" & EnumEntityType.ItemMoves_C1 & " and sidecode=" & C1_
            If DV.Count = 0 Then Return False

            DV.RowFilter = "sidetype=" & EnumEntityType.ItemMoves_C2 & " and sidecode=" & C2_
            If DV.Count = 0 Then Return False
        End Using
        Return True

    End Function

End Class
