' Builds and runs SELECT queries against the DocumentsView table and turns the rows into
' DocumentsViewInfo objects. Callers describe a query with EnumColumns values, Criteria filters
' and optional paging, TOP, sorting, random order and grouping. GetDataTable puts the SQL text
' together from GetColumnName, Getfilters and GetSortQuery, and binds filter values through a
' shared SqlParameter list. GetListDataObj runs GetDataTable and copies the first result table
' into typed objects. When paging is on, the DataSet has two tables: d0 holds the requested page
' and d1 holds the total row count.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Text
Imports System.Text.RegularExpressions

'DataTable [DocumentsView]
Public Class DocumentsView_DAO
	Inherits SoftexDAO
	Implements IDisposable

	Private DataObj As DocumentsViewInfo = Nothing

#Region "Columns Enum"

	''' <summary>
	''' Each member except NoColumnName maps in GetColumnName to a column of the same name.
	''' NoColumnName maps to an empty string, which lets a Criteria write only its operator and
	''' value.
	''' </summary>
	Public Enum EnumColumns
		Movedate
		Serial
		Code
		Doctype
		Store
		Salestaxes
		Discount
		Additions
		Amount
		Sidecode
		Salesman
		Net
		Servernow
		VisaPayment
		Discount1
		Discount2
		Duedate
		Docclass
		Discount3
		Movetext
		Storename
		Coin
		Coinrate
		Pos
		Hasmovement
		Remarks
		Basedocument
		CashPayments
		InvoiceDiscount
		TotalPayments
		TotalReturn
		TotalTaxesDiscount
		UnpaidAmount
		LastTransDate
		NoColumnName
	End Enum
#End Region

#Region "DataInfo"
	''' <summary>
	''' One row of the view. Numeric fields default to 0 and strings to "", so a column that was not
	''' selected or held DBNull looks the same as a stored zero or empty string.
	''' </summary>
	Public Class DocumentsViewInfo
		Public Movedate As Integer
		Public Serial As Integer
		Public Code As Integer
		Public Doctype As Integer
		Public Store As Integer
		Public Salestaxes As Decimal
		Public Discount As Decimal
		Public Additions As Decimal
		Public Amount As Decimal
		Public Sidecode As Integer
		Public Salesman As Integer
		Public Net As Decimal
		Public Servernow As Date
		Public VisaPayment As Decimal
		Public Discount1 As Decimal
		Public Discount2 As Decimal
		Public Duedate As Integer
		Public Docclass As Integer
		Public Discount3 As Decimal
		Public Movetext As String = ""
		Public Storename As String = ""
		Public Coin As Integer
		Public Coinrate As Decimal
		Public Pos As Integer
		Public Hasmovement As Integer
		Public Remarks As String = ""
		Public Basedocument As Integer
		Public CashPayments As Decimal
		Public InvoiceDiscount As Decimal
		Public TotalPayments As Decimal
		Public TotalReturn As Decimal
		Public TotalTaxesDiscount As Decimal
		Public UnpaidAmount As Decimal
		Public LastTransDate As Integer
	End Class
#End Region

	''' <summary>
	''' KeyValue's type must match DataType: String-convertible for Txt, List(Of Integer) for
	''' ListOfInteger, RangeInfo for RangeValues. Any other DataType is sent as a parameter
	''' holding the value.
	''' </summary>
	Public Class Criteria
		Public ColName As EnumColumns
		Public DataType As EnumDataType
		''' <summary>
		''' Starts as a new Object rather than Nothing, so an unset KeyValue still passes the
		''' Nothing check that Getfilters makes for ranges.
		''' </summary>
		Public KeyValue As Object = New Object
		Public Operation As EnumOperation
		''' <summary>
		''' Getfilters writes this connector in front of every criterion, including the first one;
		''' GetDataTable's "where 0 = 0" keeps that leading and/or valid.
		''' </summary>
		Public ConditionType As EnumCondition_And_Or
		''' <summary>
		''' OpenBracket writes "(" before the connector's condition and CloseBracket writes ")"
		''' after the value; NoBrackets writes neither.
		''' </summary>
		Public Position As EnumConditionPosition
		''' <summary>
		''' Read only for Txt criteria whose Operation is Contains, where it chooses how
		''' GetSearchQuery joins the search words.
		''' </summary>
		Public ContainsType As EnumCondition_And_Or

		Public Sub New()
		End Sub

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
	''' GetSortQuery writes Column in square brackets and adds " desc" when IsDesc is set.
	''' </summary>
	Public Class SortColumn
		Public Column As EnumColumns
		Public IsDesc As Boolean = False
		Public Sub New(ByVal Col As EnumColumns, Optional ByVal IsDescending As Boolean = False)
			Column = Col
			IsDesc = IsDescending
		End Sub
	End Class

#Region "Delete Enums"
	Public Enum EnumDeleteDocumentsView
		Error_ = 0

		Success = 1
	End Enum
#End Region

	''' <summary>
	''' The connection string goes to the base class; GetDataTable later reads it as ConStr whenever
	''' no transaction is passed.
	''' </summary>
	Public Sub New(ByVal _ConStr As String, ByVal _DBName As String)
		MyBase.New(_ConStr, _DBName)
	End Sub

	''' <summary>
	''' Example with Cols {Serial, Amount}, RowNumber enabled from 11 to 20, and no sort or filter:
	''' "with tbl as (select Serial,Amount,Row_number() over ( order by serial) as 'RowNumber' From
	''' [DocumentsView] where 0 = 0 )select  * from tbl where RowNumber between 11 and 20 order by
	''' RowNumber;" is followed by the same CTE ending in "select  count(*) as RowsCount from tbl".
	''' </summary>
	Public Function GetDataTable(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), Optional ByVal RowNumber As RangeInfo = Nothing, Optional ByVal ResultsCount As Integer = 0, Optional ByVal SortColumns As List(Of SortColumn) = Nothing, Optional ByVal RandomResults As Boolean = False, Optional ByVal GroupBy As List(Of EnumColumns) = Nothing, Optional ByRef DBTrans As SqlTransaction = Nothing) As DataSet
		Dim sb As New StringBuilder
		Dim PList As New List(Of SqlParameter)
		Dim IsRowNumber As Boolean = False
		' Paging turns on only when RowNumber is given and its Enable flag is set; otherwise
		' RowNumber is ignored.
		If Not IsNothing(RowNumber) Then
			If RowNumber.Enable Then
				IsRowNumber = True
			End If
		End If
		With sb
			If IsRowNumber Then
				.Append("with tbl as (select ")
			Else
				.Append("select ")
				' In the paged form TOP is not written here but on the outer select at the end, so
				' it limits the page and not the CTE.
				If ResultsCount > 0 Then
					.Append(" top ").Append(ResultsCount).Append(" ")
				End If
			End If

			' Every column is followed by a comma. In paged mode that comma separates the last
			' column from Row_number; otherwise the comma is removed below.
			For Each Col As EnumColumns In Cols
				.Append(GetColumnName(Col)).Append(",")
			Next
			' ROW_NUMBER needs an order inside OVER, so the sort text, including newid() when
			' RandomResults is set, goes inside the OVER clause and nowhere else.
			If IsRowNumber Then
				.Append("Row_number() over (")
				Dim IsSerialExists As Boolean = True
				If Not IsNothing(SortColumns) Then
					If SortColumns.Count > 0 Then
						.Append(GetSortQuery(SortColumns, RandomResults))
					Else
						IsSerialExists = False
					End If
				Else
					IsSerialExists = False
				End If
				' With no sort columns, row numbers are ordered by serial. EnumColumns contains
				' Serial, so this loop finds it and the Cols(0) fallback is reached only when a
				' group by leaves serial out.
				If Not IsSerialExists Then
					.Append(" order by ")
					Dim EnumStr() As String = System.Enum.GetNames(GetType(EnumColumns))
					For i As Integer = 0 To EnumStr.Length - 1
						If (EnumStr(i).ToLower = "serial") AndAlso (IsNothing(GroupBy) OrElse GroupBy.Count = 0 OrElse GroupBy.Contains(EnumColumns.Serial)) Then
							.Append("serial")
							IsSerialExists = True
							Exit For
						End If
					Next
					If Not IsSerialExists Then
						' This fallback orders by the first selected column, so Cols must hold at
						' least one entry here.
						.Append(GetColumnName(Cols(0)))
					End If
				End If
				.Append(") as 'RowNumber'")
			Else
				' Removes the trailing comma after the last selected column in the non-paged form.
				.Remove(.Length - 1, 1)
			End If
			' The always-true "0 = 0" gives every filter fragment a clause to attach its leading "
			' and " or " or " to.
			.Append(" From [DocumentsView] where 0 = 0 ")
			.Append(Getfilters(Filters, PList))

			' Grouped columns are written in the given order. SQL Server rejects the query if a
			' selected column is neither grouped nor aggregated.
			If Not IsNothing(GroupBy) Then
				If GroupBy.Count > 0 Then
					.Append(" Group by ")
					For Each GB As EnumColumns In GroupBy
						.Append(GetColumnName(GB)).Append(",")
					Next
					.Remove(.Length - 1, 1)
				End If
			End If

			' Without paging the ORDER BY ends the statement. With paging the order was already
			' used inside OVER, and the outer query orders by RowNumber.
			If Not IsRowNumber Then
				.Append(GetSortQuery(SortColumns, RandomResults))
			Else
				.Append(")select ")
				' The text so far, ending in ")select ", is saved before TOP is appended. The
				' count statement reuses this CTE and therefore counts every filtered row, not
				' only the page or the TOP rows.
				Dim qrystr As String = .ToString
				If ResultsCount > 0 Then
					.Append(" top ").Append(ResultsCount)
				End If
				.Append(" * from tbl")
				If RowNumber.Enable Then
					' BETWEEN includes both ends. For example, page 3 with 20 rows per page needs
					' FromValue 41 and ToValue 60, and both are passed through CInt.
					.Append(" where RowNumber between ").Append(CInt(RowNumber.FromValue)).Append(" and ").Append(CInt(RowNumber.ToValue))
				End If
				.Append(" order by RowNumber")
				' The two statements are joined by ";" into one batch, so Fill returns two result
				' sets that are the same size only when everything fits on one page.
				.Append(";").Append(qrystr).Append(" count(*) as RowsCount from tbl")
				qrystr = Nothing
			End If
		End With

		' Fill names each result set itself; the loop below renames them d0, d1 and so on in
		' order.
		Dim ds As New DataSet("D")

		Dim DBcon As SqlConnection = Nothing
		' With a transaction, the command must use the transaction's own connection. Otherwise a
		' new connection is made from ConStr, and SqlDataAdapter.Fill opens and closes it around
		' the query.
		If IsNothing(DBTrans) Then
			DBcon = New SqlConnection(ConStr)
		Else
			DBcon = DBTrans.Connection
		End If

		Using cmd As New SqlCommand(sb.ToString, DBcon)
			sb = Nothing
			' Parameters were collected by Getfilters while it wrote their names into the SQL
			' text, so the names in the text and in PList match.
			If PList.Count > 0 Then
				For Each P As SqlParameter In PList
					cmd.Parameters.Add(P)
				Next
				PList.Clear()
			End If
			PList = Nothing
			If Not IsNothing(DBTrans) Then
				' SqlCommand refuses to run on a connection that has a pending transaction unless
				' that transaction is assigned to it.
				cmd.Transaction = DBTrans
			End If
			Using da As New SqlDataAdapter(cmd)
				Try
					da.Fill(ds)
					For I As Integer = 0 To ds.Tables.Count - 1
						ds.Tables(I).TableName = "d" & I
					Next
				Catch ex As Exception
					LogError(ex, " ::DocumentsView.GetDataTable")
					' Without a transaction the error is only logged and the DataSet is returned,
					' possibly with no tables. With a transaction the caller receives a new
					' Exception holding the original error's text.
					If Not IsNothing(DBTrans) Then
						Throw New Exception(ex.ToString)
					End If
				End Try
			End Using
		End Using

		Return ds
	End Function

	''' <summary>
	''' RandomResults is left out of the call, so the order is never random here. Only table 0 is
	''' read, so in paged mode the count table is ignored. Any error, including a DataSet with no
	''' tables, is logged and returns Nothing rather than an empty list, so callers must tell
	''' Nothing apart from a list with no rows.
	''' </summary>
	Public Function GetListDataObj(ByVal Cols As List(Of DocumentsView_DAO.EnumColumns), ByVal Filters As List(Of Criteria), Optional ByVal RowNumber As RangeInfo = Nothing, Optional ByVal ResultsCount As Integer = 0, Optional ByVal SortColumns As List(Of SortColumn) = Nothing, Optional ByVal GroupBy As List(Of EnumColumns) = Nothing) As List(Of DocumentsViewInfo)
		Dim List As New List(Of DocumentsViewInfo)
		Try
			For Each r As DataRow In GetDataTable(Cols, Filters, RowNumber, ResultsCount, SortColumns, , GroupBy).Tables(0).Rows
				Dim D As New DocumentsViewInfo
				For Each Col As EnumColumns In Cols
					' Only the requested columns are copied, each read by its GetColumnName name.
					' A DBNull value leaves the field at its default, and the RowNumber column
					' from paging is never read.
					Select Case Col
						Case EnumColumns.Movedate
							If Not IsDBNull(r(GetColumnName(Col))) Then
								D.Movedate = CInt(r(GetColumnName(Col)))
							End If
						Case EnumColumns.Serial
							If Not IsDBNull(r(GetColumnName(Col))) Then
								D.Serial = CInt(r(GetColumnName(Col)))
							End If
						Case EnumColumns.Code
							If Not IsDBNull(r(GetColumnName(Col))) Then
								D.Code = CInt(r(GetColumnName(Col)))
							End If
						Case EnumColumns.Doctype
							If Not IsDBNull(r(GetColumnName(Col))) Then
								D.Doctype = CInt(r(GetColumnName(Col)))
							End If
						Case EnumColumns.Store
							If Not IsDBNull(r(GetColumnName(Col))) Then
								D.Store = CInt(r(GetColumnName(Col)))
							End If
						Case EnumColumns.Salestaxes
							If Not IsDBNull(r(GetColumnName(Col))) Then
								D.Salestaxes = CDec(r(GetColumnName(Col)))
							End If
						Case EnumColumns.Discount
							If Not IsDBNull(r(GetColumnName(Col))) Then
								D.Discount = CDec(r(GetColumnName(Col)))
							End If
						Case EnumColumns.Additions
							If Not IsDBNull(r(GetColumnName(Col))) Then
								D.Additions = CDec(r(GetColumnName(Col)))
							End If
						Case EnumColumns.Amount
							If Not IsDBNull(r(GetColumnName(Col))) Then
								D.Amount = CDec(r(GetColumnName(Col)))
							End If
						Case EnumColumns.Sidecode
							If Not IsDBNull(r(GetColumnName(Col))) Then
								D.Sidecode = CInt(r(GetColumnName(Col)))
							End If
						Case EnumColumns.Salesman
							If Not IsDBNull(r(GetColumnName(Col))) Then
								D.Salesman = CInt(r(GetColumnName(Col)))
							End If
						Case EnumColumns.Net
							If Not IsDBNull(r(GetColumnName(Col))) Then
								D.Net = CDec(r(GetColumnName(Col)))
							End If
						Case EnumColumns.Servernow
							If Not IsDBNull(r(GetColumnName(Col))) Then
								D.Servernow = CDate(r(GetColumnName(Col)))
							End If
						Case EnumColumns.VisaPayment
							If Not IsDBNull(r(GetColumnName(Col))) Then
								D.VisaPayment = CDec(r(GetColumnName(Col)))
							End If
						Case EnumColumns.Discount1
							If Not IsDBNull(r(GetColumnName(Col))) Then
								D.Discount1 = CDec(r(GetColumnName(Col)))
							End If
						Case EnumColumns.Discount2
							If Not IsDBNull(r(GetColumnName(Col))) Then
								D.Discount2 = CDec(r(GetColumnName(Col)))
							End If
						Case EnumColumns.Duedate
							If Not IsDBNull(r(GetColumnName(Col))) Then
								D.Duedate = CInt(r(GetColumnName(Col)))
							End If
						Case EnumColumns.Docclass
							If Not IsDBNull(r(GetColumnName(Col))) Then
								D.Docclass = CInt(r(GetColumnName(Col)))
							End If
						Case EnumColumns.Discount3
							If Not IsDBNull(r(GetColumnName(Col))) Then
								D.Discount3 = CDec(r(GetColumnName(Col)))
							End If
						Case EnumColumns.Movetext
							If Not IsDBNull(r(GetColumnName(Col))) Then
								D.Movetext = CStr(r(GetColumnName(Col)))
							End If
						Case EnumColumns.Storename
							If Not IsDBNull(r(GetColumnName(Col))) Then
								D.Storename = CStr(r(GetColumnName(Col)))
							End If
						Case EnumColumns.Coin
							If Not IsDBNull(r(GetColumnName(Col))) Then
								D.Coin = CInt(r(GetColumnName(Col)))
							End If
						Case EnumColumns.Coinrate
							If Not IsDBNull(r(GetColumnName(Col))) Then
								D.Coinrate = CDec(r(GetColumnName(Col)))
							End If
						Case EnumColumns.Pos
							If Not IsDBNull(r(GetColumnName(Col))) Then
								D.Pos = CInt(r(GetColumnName(Col)))
							End If
						Case EnumColumns.Hasmovement
							If Not IsDBNull(r(GetColumnName(Col))) Then
								D.Hasmovement = CInt(r(GetColumnName(Col)))
							End If
						Case EnumColumns.Remarks
							If Not IsDBNull(r(GetColumnName(Col))) Then
								D.Remarks = CStr(r(GetColumnName(Col)))
							End If
						Case EnumColumns.Basedocument
							If Not IsDBNull(r(GetColumnName(Col))) Then
								D.Basedocument = CInt(r(GetColumnName(Col)))
							End If
						Case EnumColumns.CashPayments
							If Not IsDBNull(r(GetColumnName(Col))) Then
								D.CashPayments = CDec(r(GetColumnName(Col)))
							End If
						Case EnumColumns.InvoiceDiscount
							If Not IsDBNull(r(GetColumnName(Col))) Then
								D.InvoiceDiscount = CDec(r(GetColumnName(Col)))
							End If
						Case EnumColumns.TotalPayments
							If Not IsDBNull(r(GetColumnName(Col))) Then
								D.TotalPayments = CDec(r(GetColumnName(Col)))
							End If
						Case EnumColumns.TotalReturn
							If Not IsDBNull(r(GetColumnName(Col))) Then
								D.TotalReturn = CDec(r(GetColumnName(Col)))
							End If
						Case EnumColumns.TotalTaxesDiscount
							If Not IsDBNull(r(GetColumnName(Col))) Then
								D.TotalTaxesDiscount = CDec(r(GetColumnName(Col)))
							End If
						Case EnumColumns.UnpaidAmount
							If Not IsDBNull(r(GetColumnName(Col))) Then
								D.UnpaidAmount = CDec(r(GetColumnName(Col)))
							End If
						Case EnumColumns.LastTransDate
							If Not IsDBNull(r(GetColumnName(Col))) Then
								D.LastTransDate = CInt(r(GetColumnName(Col)))
							End If
					End Select
				Next
				List.Add(D)
			Next

		Catch ex As Exception
			LogError(ex, " :: DocumentsView.GetListDataObj")
			List = Nothing
		End Try
		Return List
	End Function

	''' <summary>
	''' Only builds an object from the given values; it does not query the database.
	''' </summary>
	Public Function GetObject(ByVal Movedate As Integer, ByVal Serial As Integer, ByVal Code As Integer, ByVal Doctype As Integer, ByVal Store As Integer, ByVal Salestaxes As Decimal, ByVal Discount As Decimal, ByVal Additions As Decimal, ByVal Amount As Decimal, ByVal Sidecode As Integer, ByVal Salesman As Integer, ByVal Net As Decimal, ByVal Servernow As Date, ByVal VisaPayment As Decimal, ByVal Discount1 As Decimal, ByVal Discount2 As Decimal, ByVal Duedate As Integer, ByVal Docclass As Integer, ByVal Discount3 As Decimal, ByVal Movetext As String, ByVal Storename As String, ByVal Coin As Integer, ByVal Coinrate As Decimal, ByVal Pos As Integer, ByVal Hasmovement As Integer, ByVal Remarks As String, ByVal Basedocument As Integer, ByVal CashPayments As Decimal, ByVal InvoiceDiscount As Decimal, ByVal TotalPayments As Decimal, ByVal TotalReturn As Decimal, ByVal TotalTaxesDiscount As Decimal, ByVal UnpaidAmount As Decimal, ByVal LastTransDate As Integer) As DocumentsViewInfo
		Dim _Info As New DocumentsViewInfo With { _
			.Movedate = Movedate, _
			.Serial = Serial, _
			.Code = Code, _
			.Doctype = Doctype, _
			.Store = Store, _
			.Salestaxes = Salestaxes, _
			.Discount = Discount, _
			.Additions = Additions, _
			.Amount = Amount, _
			.Sidecode = Sidecode, _
			.Salesman = Salesman, _
			.Net = Net, _
			.Servernow = Servernow, _
			.VisaPayment = VisaPayment, _
			.Discount1 = Discount1, _
			.Discount2 = Discount2, _
			.Duedate = Duedate, _
			.Docclass = Docclass, _
			.Discount3 = Discount3, _
			.Movetext = Movetext, _
			.Storename = Storename, _
			.Coin = Coin, _
			.Coinrate = Coinrate, _
			.Pos = Pos, _
			.Hasmovement = Hasmovement, _
			.Remarks = Remarks, _
			.Basedocument = Basedocument, _
			.CashPayments = CashPayments, _
			.InvoiceDiscount = InvoiceDiscount, _
			.TotalPayments = TotalPayments, _
			.TotalReturn = TotalReturn, _
			.TotalTaxesDiscount = TotalTaxesDiscount, _
			.UnpaidAmount = UnpaidAmount, _
			.LastTransDate = LastTransDate _
		}
		Return _Info
	End Function

	''' <summary>
	''' The names returned here are used as SELECT items, GROUP BY items, ORDER BY items in
	''' brackets, and parameter name prefixes.
	''' </summary>
	Public Function GetColumnName(ByVal Col As EnumColumns) As String
		Select Case Col
			Case EnumColumns.Movedate : Return "Movedate"
			Case EnumColumns.Serial : Return "Serial"
			Case EnumColumns.Code : Return "Code"
			Case EnumColumns.Doctype : Return "Doctype"
			Case EnumColumns.Store : Return "Store"
			Case EnumColumns.Salestaxes : Return "Salestaxes"
			Case EnumColumns.Discount : Return "Discount"
			Case EnumColumns.Additions : Return "Additions"
			Case EnumColumns.Amount : Return "Amount"
			Case EnumColumns.Sidecode : Return "Sidecode"
			Case EnumColumns.Salesman : Return "Salesman"
			Case EnumColumns.Net : Return "Net"
			Case EnumColumns.Servernow : Return "Servernow"
			Case EnumColumns.VisaPayment : Return "VisaPayment"
			Case EnumColumns.Discount1 : Return "Discount1"
			Case EnumColumns.Discount2 : Return "Discount2"
			Case EnumColumns.Duedate : Return "Duedate"
			Case EnumColumns.Docclass : Return "Docclass"
			Case EnumColumns.Discount3 : Return "Discount3"
			Case EnumColumns.Movetext : Return "Movetext"
			Case EnumColumns.Storename : Return "Storename"
			Case EnumColumns.Coin : Return "Coin"
			Case EnumColumns.Coinrate : Return "Coinrate"
			Case EnumColumns.Pos : Return "Pos"
			Case EnumColumns.Hasmovement : Return "Hasmovement"
			Case EnumColumns.Remarks : Return "Remarks"
			Case EnumColumns.Basedocument : Return "Basedocument"
			Case EnumColumns.CashPayments : Return "CashPayments"
			Case EnumColumns.InvoiceDiscount : Return "InvoiceDiscount"
			Case EnumColumns.TotalPayments : Return "TotalPayments"
			Case EnumColumns.TotalReturn : Return "TotalReturn"
			Case EnumColumns.TotalTaxesDiscount : Return "TotalTaxesDiscount"
			Case EnumColumns.UnpaidAmount : Return "UnpaidAmount"
			Case EnumColumns.LastTransDate : Return "LastTransDate"

			Case EnumColumns.NoColumnName
				Return ""
			' Reached only for a value outside the enum, such as an integer cast to EnumColumns,
			' where ToString gives the number as text.
			Case Else
				Return Col.ToString
		End Select
	End Function

	''' <summary>
	''' Example: {Amount desc, Serial} with RandomResults gives " order by [Amount]
	''' desc,[Serial],newid()". No sort columns with RandomResults gives " order by newid() ", and
	''' no sort columns without it gives an empty string.
	''' </summary>
	Private Function GetSortQuery(ByVal SortCols As List(Of SortColumn), Optional ByVal RandomResults As Boolean = False) As String
		Dim sb As New StringBuilder
		With sb
			If Not IsNothing(SortCols) AndAlso SortCols.Count > 0 Then
				.Append(" order by ")
				For Each SC As SortColumn In SortCols
					.Append("[").Append(GetColumnName(SC.Column)).Append("]").Append(IIf(SC.IsDesc, " desc", "")).Append(",")
				Next
				.Remove(.Length - 1, 1)
			End If
			If RandomResults Then
				' A non-empty builder means an ORDER BY list was already written, so newid() is
				' added as its last key.
				If sb.Length > 0 Then
					.Append(",").Append("newid()")
				Else
					.Append(" order by newid() ")
				End If
			End If
		End With
		Return sb.ToString
	End Function

	''' <summary>
	''' Builds the where-clause tail. Int and ListOfInteger values are written into the SQL text as
	''' literals; any other value goes to PList as a SqlParameter, a range as two. Brackets come only from each
	''' criterion's Position, so callers must pair OpenBracket with CloseBracket themselves.
	''' </summary>
	Private Function Getfilters(ByVal Filters As List(Of Criteria), ByRef PList As List(Of SqlParameter)) As String
		Dim sb As New StringBuilder
		If Not IsNothing(Filters) Then
			With sb
				Dim IsAppend As Boolean = True
				'loop criteria
				For Each c As Criteria In Filters
					'Fill Query Placeholders
					IsAppend = True
					' A disabled range is skipped completely, including its connector and its
					' brackets, so an OpenBracket or CloseBracket placed on it disappears with it.
					If c.DataType = EnumDataType.RangeValues AndAlso Not IsNothing(c.KeyValue) Then
						IsAppend = CType(c.KeyValue, RangeInfo).Enable
					End If
					If IsAppend Then
						Select Case c.ConditionType
							Case EnumCondition_And_Or.And_ : .Append(" and ")
							Case EnumCondition_And_Or.OR_ : .Append(" or ")
						End Select

						Select Case c.Position
							Case EnumConditionPosition.OpenBracket : .Append("(")
						End Select

						Select Case c.Operation
							' For Contains the fragment takes the form operator(column, value),
							' with the closing parenthesis added after the value.
							Case EnumOperation.Contains : .Append(GetOperation(c.Operation)).Append("(")
						End Select

						Select Case c.ColName
							' NoColumnName writes no column, so the criterion supplies only its
							' operator and value.
							Case EnumColumns.NoColumnName
							Case Else
								.Append(GetColumnName(c.ColName))
						End Select

						Select Case c.Operation
							Case EnumOperation.Contains : .Append(", ")
							' NO_Operation writes no operator, so the column and value are placed
							' next to each other as given.
							Case EnumOperation.NO_Operation
							Case Else
								.Append(GetOperation(c.Operation))
						End Select

						Select Case c.DataType
							Case EnumDataType.Txt
								' PList.Count keeps names unique when a column appears more than
								' once. For example, Remarks after two earlier parameters becomes
								' @Remarks2, and NoColumnName becomes just "@" plus the count.
								Dim ParamName As String = "@" & GetColumnName(c.ColName) & PList.Count
								Select Case c.Operation
									Case EnumOperation.Contains
										PList.Add(New SqlParameter(ParamName, GetSearchQuery(c.KeyValue.ToString, c.ContainsType)))
									Case Else
										PList.Add(New SqlParameter(ParamName, c.KeyValue.ToString))
								End Select
								.Append(ParamName)

							Case EnumDataType.ListOfInteger
								.Append(GetSerialsStrFromList(CType(c.KeyValue, List(Of Integer))))
							Case EnumDataType.Int
								' Int values go through CInt and are written as literal text, so
								' KeyValue must convert to Integer, or an exception is thrown
								' here.
								.Append(CInt(c.KeyValue))
							Case EnumDataType.RangeValues
								If IsAppend Then
									Dim R As RangeInfo = CType(c.KeyValue, RangeInfo)
									' A range writes two parameters joined by " And ", for example
									' "@Movedate0 And @Movedate1", which serve as the two bounds
									' after the operator.
									Dim ParamName As String = "@" & GetColumnName(c.ColName) & PList.Count
									PList.Add(New SqlParameter(ParamName, R.FromValue))
									sb.Append(ParamName).Append(" And ")
									ParamName = "@" & GetColumnName(c.ColName) & PList.Count
									PList.Add(New SqlParameter(ParamName, R.ToValue))
									sb.Append(ParamName)
									R = Nothing
								End If
							' No_DATA writes no value, for criteria whose operator or brackets
							' already form the whole condition.
							Case EnumDataType.No_DATA
							Case Else
								' Any other DataType binds KeyValue as it is, leaving its SQL type
								' to SqlParameter's inference.
								Dim ParamName As String = "@" & GetColumnName(c.ColName) & PList.Count
								PList.Add(New SqlParameter(ParamName, c.KeyValue))
								.Append(ParamName)
						End Select

						Select Case c.Operation
							Case EnumOperation.Contains : .Append(")")
						End Select

						Select Case c.Position
							Case EnumConditionPosition.CloseBracket : .Append(")")
						End Select

					End If
				Next
			End With
		End If
		Return sb.ToString
	End Function

	''' <summary>
	''' Splits on spaces and joins the words with And or Or according to ContainsType.
	''' Words inside a double-quoted phrase are joined with " near " instead. For example, red
	''' "big car" with And_ gives: red And "big near car". No near is added next to a token that
	''' is only a quote mark.
	''' </summary>
	Private Function GetSearchQuery(ByVal Str As String, Optional ByVal ContainsType As EnumCondition_And_Or = EnumCondition_And_Or.And_) As String
		Dim sb As New StringBuilder
		' Runs of spaces produce no empty words, so an empty or all-space string returns "".
		Dim StrArr() As String = Str.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
		Dim i As Integer = 0
		Dim IsDoubleQutaExists As Boolean = False
		With sb
			Do While (i < StrArr.Length)
				If i <> 0 Then
					'Fill the string
					If IsDoubleQutaExists Then
						' Skips the near when either neighbouring token is a lone quote mark, so a
						' spaced-out quote never gets a near before or after it.
						If Not (StrArr(i - 1) = """") And Not (StrArr(i) = """") Then
							.Append(" near ")
						End If
					Else
						' Outside a phrase, And_ or OR_ choose the joiner; any other ContainsType
						' value puts the two words together with nothing between them.
						Select Case ContainsType
							Case EnumCondition_And_Or.And_
								.Append(" And ")
							Case EnumCondition_And_Or.OR_
								.Append(" Or ")
						End Select
					End If
				End If
				' Each quote in a token toggles phrase mode. A word that both opens and
				' closes a quote, such as "big", toggles it twice: on, then back off.
				If (StrArr(i).Length - StrArr(i).Replace("""", "").Length) Mod 2 = 1 Then
					If IsDoubleQutaExists Then
						IsDoubleQutaExists = False
					Else
						IsDoubleQutaExists = True
					End If
				End If
				sb.Append(StrArr(i))
				i += 1
			Loop
		End With
		Return sb.ToString
	End Function

	''' <summary>
	''' Removes whole words from the listed set, including single letters and single digits, without
	''' regard to case. Each match may take one space on either side and is replaced by one space;
	''' spaces are then collapsed and the ends trimmed. For example, "Of the red car" becomes "red
	''' car", while "10" stays because "1" is not a whole word there.
	''' </summary>
	Public Function StripNoiseWords(ByVal s As String) As String
		Dim noisewords As String = "\s?\b(?:about|1|after|2|all|also|3|an|4|and|5|another|6|any|7|are|8|as|9|at|0|be|$|because|been|before|being|between|both|but|by|came|can|come|could|did|do|does|each|else|for|from|get|got|has|had|he|have|her|here|him|himself|his|how|if|in|into|is|it|its|just|like|make|many|me|might|more|most|much|must|my|never|no|now|of|on|only|or|other|our|out|over|re|said|same|see|should|since|so|some|still|such|take|than|that|the|their|them|then|there|these|they|this|those|through|to|too|under|up|use|very|want|was|way|we|well|were|what|when|where|which|while|who|will|with|would|you|your|a|b|c|d|e|f|g|h|i|j|k|l|m|n|o|p|q|r|s|t|u|v|w|x|y|z)\b\s?"
		Dim FilterStr As String = Regex.Replace(s, noisewords, " ", RegexOptions.IgnoreCase)
		'replace double spaces with singles, in case words were removed from the middle
		FilterStr = Regex.Replace(FilterStr, "\s+", " ")

		'remove whitespace from the start and end of the text
		Return FilterStr.Trim
	End Function

#Region " IDisposable Support "
	Private disposedValue As Boolean ' To detect redundant calls

	' IDisposable
	Protected Overridable Sub Dispose(ByVal disposing As Boolean)
		' Only the DataObj reference is cleared, whether or not disposing is True; a second call
		' finds disposedValue set and does nothing.
		If Not Me.disposedValue Then
			DataObj = Nothing
		End If
		Me.disposedValue = True
	End Sub

	' This code added by Visual Basic to correctly implement the disposable pattern.
	Public Sub Dispose() Implements IDisposable.Dispose
		Dispose(True)
		GC.SuppressFinalize(Me)
	End Sub
#End Region

End Class
