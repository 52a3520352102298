' Reads and writes rows of the ImContracts table. Every query names its columns through
' GetColumnName, which maps EnumColumns members to column names. LoadItem and the per-column
' indexed properties work on one row at a time and share the cached DataObj. SaveData and
' DeleteItem call the stored procedures AddImContract and DeleteImContract, GetDataTable builds
' filtered, sorted or paged SELECT text from Criteria and SortColumn lists, and UpdateDataTable
' writes a DataTable's pending changes back. Every write takes an optional caller transaction;
' without one it opens, and then closes or disposes, its own connection, and the batch methods
' begin their own transaction.
Imports System.Data.SqlClient
Imports System.Text
Imports System.Text.RegularExpressions

''' <summary>
''' Each call opens and disposes its own connection unless given a transaction. The instance keeps
''' one cached ImContractInfo, DataObj, which LoadItem replaces and the field property setters
''' change.
''' </summary>
Public Class ImContracts_DAO

	Inherits SoftexDAO
	Implements IDisposable
	''' <summary>
	''' Holds the row most recently returned by LoadItem with UpdateInternalObj True. It can also
	''' hold an empty ImContractInfo after a miss, or Nothing after a failed load or Dispose.
	''' Property getters use it only when its Serial equals the requested one.
	''' </summary>
	Private DataObj As ImContractInfo = Nothing
	''' <summary>
	''' Set by Dispose(Boolean) so the cache is cleared only on the first call.
	''' </summary>
	Private disposedValue As Boolean = False

#Region "Enums"


	''' <summary>
	''' Result of DeleteItem. Error_ is the zero value, so a freshly created variable already holds
	''' it until success is reported.
	''' </summary>
	Public Enum EnumDeleteImContract
		Error_ = 0
		Success = 1
	End Enum

#End Region

	''' <summary>
	''' ConStr, which every method below uses to open its own connection, comes from the base class
	''' through this call.
	''' </summary>
	Public Sub New(_ConStr As String, _DBName As String)
		MyBase.New(_ConStr, _DBName)
	End Sub

#Region "Load Data"
	''' <summary>
	''' Returns the row with this Serial. If no row matches, it returns a new ImContractInfo whose
	''' Serial stays 0 and whose fields keep their defaults. On any exception it returns Nothing.
	''' With UpdateInternalObj True, the result replaces DataObj even when it is empty or Nothing.
	''' </summary>
	Public Function LoadItem(Serial As Integer, _
							 Optional UpdateInternalObj As Boolean = True) As ImContractInfo

		Dim Obj As New ImContractInfo
		Using Con As New SqlConnection(ConStr)
			' Only the serial value travels as a parameter; the table and column names are fixed
			' text.
			Using Cmd As New SqlCommand("select * from [" & "ImContracts" & "] where [" & GetColumnName(EnumColumns.Serial) & "]=@Serial", Con)
				Cmd.Parameters.AddWithValue("@Serial", Serial)
				Try
					Con.Open()
					' The reader is not in a Using block; if Read or a conversion throws, the
					' connection's Using disposes the connection and the reader goes with it.
					Dim DataRead As SqlDataReader = Cmd.ExecuteReader
					If DataRead.Read() Then
						' Serial is copied from the argument, so it is set only when a row was
						' actually read; a miss leaves it at 0.
						Obj.Serial = Serial

						' Each column is checked for DBNull before conversion. A null leaves the
						' field at its default: 0 for numbers, "" for strings, and the default
						' Date for Servernow.
						If Not IsDBNull(DataRead(GetColumnName(EnumColumns.Scode))) Then _
																Obj.Scode = CInt(DataRead(GetColumnName(EnumColumns.Scode)))
						If Not IsDBNull(DataRead(GetColumnName(EnumColumns.Movedate))) Then _
																Obj.Movedate = CInt(DataRead(GetColumnName(EnumColumns.Movedate)))
						If Not IsDBNull(DataRead(GetColumnName(EnumColumns.Coin))) Then _
																Obj.Coin = CInt(DataRead(GetColumnName(EnumColumns.Coin)))
						If Not IsDBNull(DataRead(GetColumnName(EnumColumns.Coinrate))) Then _
																Obj.Coinrate = CDec(DataRead(GetColumnName(EnumColumns.Coinrate)))
						If Not IsDBNull(DataRead(GetColumnName(EnumColumns.Remarks))) Then _
																Obj.Remarks = CStr(DataRead(GetColumnName(EnumColumns.Remarks)))
						If Not IsDBNull(DataRead(GetColumnName(EnumColumns.Name))) Then _
																Obj.Name = CStr(DataRead(GetColumnName(EnumColumns.Name)))
						If Not IsDBNull(DataRead(GetColumnName(EnumColumns.Code))) Then _
																Obj.Code = CStr(DataRead(GetColumnName(EnumColumns.Code)))
						If Not IsDBNull(DataRead(GetColumnName(EnumColumns.Status))) Then _
																Obj.Status = CInt(DataRead(GetColumnName(EnumColumns.Status)))
						If Not IsDBNull(DataRead(GetColumnName(EnumColumns.Servernow))) Then _
																Obj.Servernow = CDate(DataRead(GetColumnName(EnumColumns.Servernow)))
						If Not IsDBNull(DataRead(GetColumnName(EnumColumns.Supplier))) Then _
																Obj.Supplier = CInt(DataRead(GetColumnName(EnumColumns.Supplier)))

					End If
					DataRead.Close()
					DataRead = Nothing
					Con.Close()
				Catch ex As Exception
					LogError(ex, " :: ImContracts.LoadItem")
					' A failed read reports Nothing rather than a partly filled object, and that
					' Nothing is still cached below when UpdateInternalObj is True.
					Obj = Nothing
				End Try
			End Using
		End Using
		If UpdateInternalObj Then DataObj = Obj

		Return Obj
	End Function

#End Region

	Public Function SaveData(Serial As Integer, Scode As Integer, Movedate As Integer, Coin As Integer, Coinrate As Decimal, Remarks As String, Name As String, Code As String, Status As Integer, Supplier As Integer, _
							 Optional ByRef DBTrans As SqlTransaction = Nothing) As SaveResult
		Dim Res As New SaveResult
		Dim Con As SqlConnection = Nothing
		Dim IsTrans As Boolean = False
		' With a caller's transaction, its connection is reused and left open. Only a connection
		' created here is opened, closed and disposed by this method.
		If IsNothing(DBTrans) Then
			Con = New SqlConnection(ConStr)
		Else
			Con = DBTrans.Connection
			IsTrans = True
		End If

		Using SqlCmd As New SqlCommand("AddImContract", Con)
			SqlCmd.CommandType = CommandType.StoredProcedure
			With SqlCmd.Parameters
				.AddWithValue("@" & GetColumnName(EnumColumns.Serial), Serial)
				.AddWithValue("@" & GetColumnName(EnumColumns.Scode), Scode)
				.AddWithValue("@" & GetColumnName(EnumColumns.Movedate), Movedate)
				.AddWithValue("@" & GetColumnName(EnumColumns.Coin), Coin)
				.AddWithValue("@" & GetColumnName(EnumColumns.Coinrate), Coinrate)
				.AddWithValue("@" & GetColumnName(EnumColumns.Remarks), Remarks)
				.AddWithValue("@" & GetColumnName(EnumColumns.Name), Name)
				.AddWithValue("@" & GetColumnName(EnumColumns.Code), Code)
				.AddWithValue("@" & GetColumnName(EnumColumns.Status), Status)
				.AddWithValue("@" & GetColumnName(EnumColumns.Supplier), Supplier)
				' The procedure is expected to write the new row's serial here. It is read only
				' when Serial was 0.
				.Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output
			End With

			' SqlClient refuses to run a command on a connection with a pending local transaction
			' unless the command is enlisted in that transaction.
			If IsTrans Then SqlCmd.Transaction = DBTrans
			Try
				If Not IsTrans Then Con.Open()
				SqlCmd.ExecuteNonQuery()
				' Example: Serial 0 and a procedure that sets @newcode to 57 give Finish(57,
				' Success). Serial 12 gives Finish(12, Success), whatever @newcode holds.
				If Serial = 0 Then Serial = CInt(SqlCmd.Parameters("@newcode").Value)

				If Not IsTrans Then Con.Close()
				Res.Finish(Serial, Result.Success, "")
			Catch sqlex As SqlException
				LogError(sqlex, " ::ImContracts.SaveData")
				' SQL Server error 2601 is a duplicate key in a unique index. It maps to
				' SavedBefore with serial 0, and every other SqlException maps to Error_.
				If sqlex.Number = 2601 Then ' problem: mwgood before
					Res.Finish(0, Result.SavedBefore, "")
				Else
					Res.Finish(0, Result.Error_, "")
				End If

			Catch ex As Exception
				LogError(ex, " ::ImContracts.SaveData")
				Res.Finish(0, Result.Error_, "")

			Finally
				' Runs on success and failure alike; the Using only disposes the command, so the
				' connection must be disposed here.
				If Not IsTrans Then Con.Dispose()
			End Try
		End Using

		Return Res

	End Function

	Public Function DeleteItem(Serial As Integer, _
									Optional ByRef DBTrans As SqlTransaction = Nothing) _
																				As EnumDeleteImContract
		' New on an enum gives its zero value, Error_, so only a "1" from the procedure changes
		' the result.
		Dim RES As New EnumDeleteImContract
		Dim Con As SqlConnection = Nothing
		Dim IsTrans As Boolean = False

		If IsNothing(DBTrans) Then
			Con = New SqlConnection(ConStr)
		Else
			Con = DBTrans.Connection
			IsTrans = True
		End If

		Using SqlCmd As New SqlCommand("DeleteImContract", Con)
			SqlCmd.CommandType = CommandType.StoredProcedure
			With SqlCmd.Parameters
				' Output text of up to 100 characters. Only the exact value "1" counts as success.
				.Add("@errtxt", SqlDbType.NVarChar, 100).Direction = ParameterDirection.Output
				.AddWithValue("@Serial", Serial)
			End With

			Try
				If IsTrans Then
					SqlCmd.Transaction = DBTrans
				Else
					Con.Open()
				End If
				SqlCmd.ExecuteNonQuery()
				If Not IsTrans Then Con.Close()

				' Output values are filled in after ExecuteNonQuery. A null output is DBNull,
				' whose ToString is "", so it counts as failure.
				Dim ResultText As String = SqlCmd.Parameters("@errtxt").Value.ToString()
				If ResultText = "1" Then
					RES = EnumDeleteImContract.Success
				Else
					' This throw is caught just below, logged, and replaced by another plain
					' Exception, so the caller sees no message; the detail is only in the log.
					If IsTrans Then Throw New Exception
				End If
			Catch ex As Exception
				LogError(ex, " ::ImContracts.DeleteItem")
				If IsTrans Then Throw New Exception
				RES = EnumDeleteImContract.Error_
			Finally
				If Not IsTrans Then Con.Dispose()
			End Try

		End Using
		Return RES
	End Function

	''' <summary>
	''' Deletes every listed serial in one transaction. When it owns the transaction, any failed
	''' delete rolls back all earlier deletes and the method returns False. An empty list commits an
	''' empty transaction and returns True. Inside a caller's transaction a failure throws instead.
	''' </summary>
	Public Function DeleteSomeItems(Serials As List(Of Integer), _
									Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean

		Dim res As Boolean = False
		Dim Con As SqlConnection = Nothing
		Dim IsTrans As Boolean = False

		If IsNothing(DBTrans) Then
			Con = New SqlConnection(ConStr)
		Else
			Con = DBTrans.Connection
			IsTrans = True
		End If

		Try
			If Not IsTrans Then
				Con.Open()
				' DBTrans is ByRef, so the transaction started here is also held in the caller's
				' variable during the call. It is set back to Nothing once committed or rolled back.
				DBTrans = Con.BeginTransaction
			End If

			For Each Row In Serials
				' DeleteItem, given a transaction, throws rather than returning Error_, so a
				' failed delete reaches the Catch either way.
				If Not DeleteItem(Row, DBTrans) = EnumDeleteImContract.Success Then Throw New Exception
			Next

			If Not IsTrans Then
				DBTrans.Commit()
				DBTrans = Nothing
				Con.Close()
			End If
			res = True

		Catch ex As Exception
			LogError(ex, " ::ImContracts.DeleteSomeItems")
			res = False
			' In a caller's transaction the exception is rethrown and nothing is cleaned up,
			' because the caller owns the transaction and connection. Otherwise the transaction
			' started here is rolled back and the connection disposed.
			If IsTrans Then Throw New Exception Else If Not IsNothing(DBTrans) Then DBTrans.Rollback()
			DBTrans = Nothing
			Con.Dispose()
		End Try
		Return res

	End Function

	''' <summary>
	''' Finds the serials of all rows matching Filters, using the same transaction, then deletes
	''' them through the list overload. Outside a transaction, GetDataTable swallows query errors
	''' and returns a DataSet with no tables, which yields False here. When no row matches, the list
	''' is empty and the result is True.
	''' </summary>
	Public Function DeleteSomeItems(Filters As List(Of Criteria), _
									Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean
		Dim res As Boolean = False
		Dim Cols As New List(Of EnumColumns)
		Cols.Add(EnumColumns.Serial)
		Dim SerialsList As New List(Of Integer)
		Dim Ds As DataSet = GetDataTable(Cols, Filters, , , , , , DBTrans)
		If Ds.Tables.Count = 0 Then Return False
		For Each Row As DataRow In Ds.Tables(0).Rows
			SerialsList.Add(CInt(Row(GetColumnName(EnumColumns.Serial))))
		Next
		If DeleteSomeItems(SerialsList, DBTrans) Then _
													res = True
		Return res
	End Function


#Region "Get Data Table"

	''' <summary>
	''' Builds and runs one SELECT over ImContracts, always restricted to Serial&lt;&gt;0. Without
	''' paging it returns one table, with optional TOP, GROUP BY and ORDER BY. With an enabled
	''' RowNumber it wraps the query in a CTE named tbl and returns two tables: the requested page
	''' ordered by RowNumber, then a single RowsCount row counting every row in tbl. The tables are
	''' renamed d0 and d1.
	''' </summary>
	Public Function GetDataTable(Cols As List(Of EnumColumns), _
								Filters As List(Of Criteria), _
								Optional RowNumber As RangeInfo = Nothing, _
								Optional ResultsCount As Integer = 0, _
								Optional SortColumns As List(Of SortColumn) = Nothing, _
								Optional RandomResults As Boolean = False, _
								Optional GroupBy As List(Of EnumColumns) = Nothing, _
								Optional ByRef DBTrans As SqlTransaction = Nothing) As DataSet

		Dim SqlQuery As New StringBuilder
		Dim ParametersList As New List(Of SqlParameter)
		Dim IsRowNumber As Boolean = False

		' Paging needs both a RowNumber object and its Enable flag; otherwise the plain form is
		' built.
		If Not IsNothing(RowNumber) AndAlso RowNumber.Enable = True Then _
																		IsRowNumber = True

		With SqlQuery
			If IsRowNumber Then
				.Append("with tbl as (select ")
			Else
				.Append("select ")
				' In paging mode TOP is not put inside the CTE; it is applied to the outer select
				' instead.
				If ResultsCount > 0 Then _
													.Append(" top ").Append(ResultsCount).Append(" ")
			End If

			' Each column is followed by a comma. In paging mode that comma separates the last
			' column from Row_number(); in the plain form it is removed after the loop.
			For Each Str As EnumColumns In Cols
				.Append(GetColumnName(Str)).Append(",")
			Next

			If IsRowNumber Then
				.Append("Row_number() over ( order by ")
				Dim IsOrderByFound As Boolean = True
				If Not IsNothing(SortColumns) Then
					If SortColumns.Count > 0 Then
						' GetSortQuery returns text starting with " order by ", which is cut off
						' so the column list fits inside OVER. Example: [Name desc] gives " order
						' by [Name] desc", and "[Name] desc" is appended here. RandomResults adds
						' ",newid()" to it.
						.Append(GetSortQuery(SortColumns, RandomResults).Substring(" order by ".Length))
					Else
						IsOrderByFound = False
					End If
				Else
					IsOrderByFound = False
				End If

				' EnumColumns has a Serial member, so with no sort columns rows are numbered by
				' serial, unless a group by leaves serial out. Random ordering is not applied in
				' that case.
				If IsOrderByFound = False Then
					Dim ColNames() As String = [Enum].GetNames(GetType(EnumColumns))

					For i As Integer = 0 To ColNames.Length - 1
						If ColNames(i).ToLower() = "serial" AndAlso (IsNothing(GroupBy) OrElse GroupBy.Count = 0 OrElse GroupBy.Contains(EnumColumns.Serial)) Then
							.Append("serial")
							IsOrderByFound = True
							Exit For
						End If
					Next

					' Used when group by leaves serial out: rows are then numbered by the first
					' requested column.
					If IsOrderByFound = False Then _
														.Append(GetColumnName(Cols(0)))
				End If


				.Append(") as 'RowNumber'")

			Else
				.Remove(.Length - 1, 1)
			End If

			' The fixed condition lets every filter start with its own " and " or " or "
			' connector.
			.Append(" From [").Append("ImContracts").Append("] where ").Append(GetColumnName(EnumColumns.Serial)).Append("<>0 ")
			.Append(Getfilters(Filters, ParametersList))

			' Every group-by column is comma-joined and the trailing comma is removed. The
			' selected columns must agree with this list for SQL Server to accept the query.
			If Not IsNothing(GroupBy) AndAlso GroupBy.Count > 0 Then
				.Append(" Group by ")
				For Each Str As EnumColumns In GroupBy
					.Append(GetColumnName(Str)).Append(",")
				Next
				.Remove(.Length - 1, 1)
			End If

			If IsRowNumber = False Then
				.Append(GetSortQuery(SortColumns, RandomResults))
			Else
				.Append(")").Append("select ")
				' Snapshot of "with tbl as (...)select ", reused below so a second statement can
				' count the same CTE rows.
				Dim TmpQuery As String = .ToString()
				If ResultsCount > 0 Then
					.Append(" top ").Append(ResultsCount)
				End If
				.Append(" * from tbl")
				' Bounds are inclusive. Example: FromValue 11 and ToValue 20 return RowNumber 11
				' through 20, a page of 10, and TOP can cut it shorter.
				If RowNumber.Enable Then _
					.Append(" where RowNumber between ").Append(CInt(RowNumber.FromValue)).Append(" and ").Append(CInt(RowNumber.ToValue))

				.Append(" order by RowNumber")
				' The second statement repeats the CTE and counts all of its rows, ignoring TOP
				' and the page bounds, so callers get the total for paging.
				.Append(";").Append(TmpQuery).Append(" count(*) as RowsCount from tbl")
				TmpQuery = Nothing
			End If

		End With
		Dim Ds As New DataSet("D")

		Dim Con As SqlConnection = Nothing
		' The connection is not opened here. SqlDataAdapter.Fill opens a closed connection and
		' closes it again, and leaves an already open transaction connection open.
		If IsNothing(DBTrans) Then
			Con = New SqlConnection(ConStr)
		Else
			Con = DBTrans.Connection
		End If


		' The parameters Getfilters collected must be attached to this command, because the query
		' text refers to them by name.
		Using SqlCmd As New SqlCommand(SqlQuery.ToString(), Con)
			SqlQuery = Nothing
			If ParametersList.Count > 0 Then
				For Each Pr In ParametersList
					SqlCmd.Parameters.Add(Pr)
				Next
				ParametersList.Clear()
			End If
			ParametersList = Nothing

			If Not IsNothing(DBTrans) Then SqlCmd.Transaction = DBTrans

			Using Adp As New SqlDataAdapter(SqlCmd)

				Try
					Adp.Fill(Ds)
					For i As Integer = 0 To Ds.Tables.Count - 1
						' Fill names result tables Table, Table1 and so on; callers get d0 and d1
						' instead.
						Ds.Tables(i).TableName = "d" & i
					Next
				Catch ex As Exception
					LogError(ex, " ::ImContracts.GetDataTable")
					' Outside a transaction the error is only logged and the possibly empty
					' DataSet is returned. Inside one it is rethrown with the full exception text,
					' so the caller can roll back.
					If Not IsNothing(DBTrans) Then _
															Throw New Exception(ex.ToString())
				End Try
			End Using
		End Using
		Return Ds
	End Function

#End Region

#Region "Update DataTable"

	Public Function UpdateDataTable(ByRef Tablex As DataTable, _
									Columns As List(Of EnumColumns), _
									PrimaryColumn As EnumColumns, _
									Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean
		Dim InsertQuery As New StringBuilder("Insert Into ImContracts (")
		Dim IsProccess As Boolean
		Dim UpdateQuery As New StringBuilder("Update ImContracts set ")
		Dim ParQuery As New StringBuilder
		For Each Str As EnumColumns In Columns
			InsertQuery.Append("[").Append(GetColumnName(Str)).Append("]").Append(",")
			' ParQuery builds the VALUES list. Its comma is added before each name except the
			' first, so no trimming is needed.
			If ParQuery.Length <> 0 Then ParQuery.Append(",")
			ParQuery.Append("@").Append(GetColumnName(Str))

			UpdateQuery.Append(GetColumnName(Str)).Append("=@").Append(GetColumnName(Str)).Append(",")
		Next
		InsertQuery.Remove(InsertQuery.Length - 1, 1)
		' @@identity is the last identity value created in the session. It is read back as the new
		' row's serial after each insert.
		InsertQuery.Append(") values (").Append(ParQuery.ToString()).Append("); set @newcode=@@identity")
		ParQuery = Nothing

		UpdateQuery.Remove(UpdateQuery.Length - 1, 1)
		UpdateQuery.Append(" where ").Append(GetColumnName(PrimaryColumn)).Append("=@").Append(GetColumnName(PrimaryColumn))

		Dim Con As SqlConnection = Nothing
		Dim IsTrans As Boolean = False

		If IsNothing(DBTrans) Then
			Con = New SqlConnection(ConStr)
		Else
			Con = DBTrans.Connection
			IsTrans = True
		End If

		Using SqlCmd As New SqlCommand("", Con)
			Try
				If Not IsTrans Then
					Con.Open()
					' The transaction started here is assigned to the ByRef DBTrans, so the
					' caller's variable holds it until it is committed or rolled back.
					DBTrans = Con.BeginTransaction()
				End If
				SqlCmd.Transaction = DBTrans
				For Each Row As DataRow In Tablex.Rows
					Select Case Row.RowState
						Case DataRowState.Modified, DataRowState.Added
							If Row.RowState = DataRowState.Added Then
								SqlCmd.CommandText = InsertQuery.ToString()
							Else
								SqlCmd.CommandText = UpdateQuery.ToString()
							End If

							With SqlCmd.Parameters
								' One command is reused for every row, so the previous row's
								' parameters must be cleared first.
								.Clear()
								For Each Str As EnumColumns In Columns
									.AddWithValue("@" & GetColumnName(Str), Row(GetColumnName(Str)))
								Next
								If Row.RowState = DataRowState.Added Then
									.Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output
								Else
									' Only updates need the key parameter for their WHERE clause;
									' inserts get @newcode instead.
									.AddWithValue("@" & GetColumnName(PrimaryColumn), Row(GetColumnName(PrimaryColumn)))
								End If
							End With

							SqlCmd.ExecuteNonQuery()
							' The new serial is always written into the Serial column, whichever
							' column PrimaryColumn names.
							If Row.RowState = DataRowState.Added Then Row(GetColumnName(EnumColumns.Serial)) = SqlCmd.Parameters("@newcode").Value
						Case DataRowState.Deleted
							' A deleted row's current values can't be read, so the key comes from
							' its Original version. DeleteItem gets the transaction, so a failed
							' delete throws and rolls back the whole batch.
							DeleteItem(CInt(Row(GetColumnName(EnumColumns.Serial), DataRowVersion.Original)), DBTrans)
					End Select

				Next
				If Not IsTrans Then
					DBTrans.Commit()
					DBTrans = Nothing
					Con.Close()
				End If
				IsProccess = True
			Catch ex As Exception
				LogError(ex, " ::ImContracts.UpdateDataTable")
				IsProccess = False
				' Same cleanup rule as DeleteSomeItems: rethrow inside a caller's transaction;
				' otherwise roll back and dispose the connection opened here.
				If IsTrans Then Throw New Exception Else If Not IsNothing(DBTrans) Then DBTrans.Rollback()
				DBTrans = Nothing
				Con.Dispose()
			End Try
		End Using
		Return IsProccess
	End Function


#End Region

#Region "GetListDataObj"

	''' <summary>
	''' Runs GetDataTable with no transaction and no random ordering, then maps each row of the
	''' first table to an ImContractInfo. Only the fields listed in Cols are filled; the rest keep
	''' their defaults. In paging mode that table is the page, and its RowNumber column is ignored.
	''' Any error, including a failed query that left no tables, returns Nothing.
	''' </summary>
	Public Function GetListDataObj(Cols As List(Of EnumColumns), _
						 Filters As List(Of Criteria), _
						 Optional RowNumber As RangeInfo = Nothing, _
						 Optional ResultsCount As Integer = 0, _
						 Optional SortColumns As List(Of SortColumn) = Nothing, _
						 Optional GroupBy As List(Of EnumColumns) = Nothing) As List(Of ImContractInfo)
		Dim List As New List(Of ImContractInfo)
		Try
			For Each Row As DataRow In GetDataTable(Cols, Filters, RowNumber, ResultsCount, SortColumns, GroupBy:=GroupBy).Tables(0).Rows
				Dim Data As New ImContractInfo
				For Each Col In Cols
					Select Case Col
						Case EnumColumns.Serial
							If Not IsDBNull(Row(GetColumnName(Col))) Then
								Data.Serial = CInt(Row(GetColumnName(Col)))
							End If
						Case EnumColumns.Scode
							If Not IsDBNull(Row(GetColumnName(Col))) Then
								Data.Scode = CInt(Row(GetColumnName(Col)))
							End If
						Case EnumColumns.Movedate
							If Not IsDBNull(Row(GetColumnName(Col))) Then
								Data.Movedate = CInt(Row(GetColumnName(Col)))
							End If
						Case EnumColumns.Coin
							If Not IsDBNull(Row(GetColumnName(Col))) Then
								Data.Coin = CInt(Row(GetColumnName(Col)))
							End If
						Case EnumColumns.Coinrate
							If Not IsDBNull(Row(GetColumnName(Col))) Then
								Data.Coinrate = CDec(Row(GetColumnName(Col)))
							End If
						Case EnumColumns.Remarks
							If Not IsDBNull(Row(GetColumnName(Col))) Then
								Data.Remarks = CStr(Row(GetColumnName(Col)))
							End If
						Case EnumColumns.Name
							If Not IsDBNull(Row(GetColumnName(Col))) Then
								Data.Name = CStr(Row(GetColumnName(Col)))
							End If
						Case EnumColumns.Code
							If Not IsDBNull(Row(GetColumnName(Col))) Then
								Data.Code = CStr(Row(GetColumnName(Col)))
							End If
						Case EnumColumns.Status
							If Not IsDBNull(Row(GetColumnName(Col))) Then
								Data.Status = CInt(Row(GetColumnName(Col)))
							End If
						Case EnumColumns.Servernow
							If Not IsDBNull(Row(GetColumnName(Col))) Then
								Data.Servernow = CDate(Row(GetColumnName(Col)))
							End If
						Case EnumColumns.Supplier
							If Not IsDBNull(Row(GetColumnName(Col))) Then
								Data.Supplier = CInt(Row(GetColumnName(Col)))
							End If
					End Select
				Next
				List.Add(Data)
			Next
		Catch ex As Exception
			LogError(ex, " :: ImContracts.GetListDataObj")
			List = Nothing
		End Try
		Return List
	End Function

#End Region

#Region "Get Object"
	''' <summary>
	''' Builds an ImContractInfo from its arguments alone. It touches neither the database nor
	''' DataObj.
	''' </summary>
	Public Function GetObject(Serial As Integer, Scode As Integer, Movedate As Integer, Coin As Integer, Coinrate As Decimal, Remarks As String, Name As String, Code As String, Status As Integer, Servernow As DateTime, Supplier As Integer
							  ) As ImContractInfo
		Dim ObjInfo As New ImContractInfo
        With ObjInfo
            .Serial = Serial
            .Scode = Scode
            .Movedate = Movedate
            .Coin = Coin
            .Coinrate = Coinrate
            .Remarks = Remarks
            .Name = Name
            .Code = Code
            .Status = Status
            .Servernow = Servernow
            .Supplier = Supplier
        End With
		Return ObjInfo
	End Function
#End Region

#Region "Public Properites"
#Region "Scode"
	''' <summary>
	''' Scode is the default property. The getter returns the cached DataObj field when the cached
	''' contract is this Serial. Otherwise it loads the row for Serial, which also caches it.
	''' </summary>
	Default Public Property Scode(Serial As Integer, _
					   Optional UpdateDB As Boolean = True, _
					   Optional UpdateInternalObj As Boolean = True, _
					   Optional ByVal DBTrans As SqlTransaction = Nothing _
					   ) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Scode
            Else
                ' LoadItem is called with its default UpdateInternalObj True, so this row becomes
                ' the cache and the next get for the same Serial is served from DataObj.
                Dim Info As ImContractInfo = CheckLoaded(LoadItem(Serial), Serial)
                Return Info.Scode
            End If
        End Get
        Set(ByVal Value As Integer)
            If UpdateDB = True Then
                Dim UpdateQuery As New StringBuilder("Update ImContracts set ")
                Dim ParName As String = GetColumnName(EnumColumns.Scode)
                ' The serial is written into the text as an integer; only the new value travels as
                ' a parameter.
                UpdateQuery.Append("[").Append(ParName).Append("]=@").Append(ParName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Con As SqlConnection = Nothing
                Dim IsTrans As Boolean = False

                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    IsTrans = True
                End If
                Using SqlCmd As New SqlCommand(UpdateQuery.ToString(), Con)
                    UpdateQuery = Nothing

                    SqlCmd.Parameters.AddWithValue("@" & ParName, Value)

                    Try
                        If IsTrans Then
                            SqlCmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If

                        SqlCmd.ExecuteNonQuery()

                        If Not IsTrans Then _
                                    Con.Close()
                    Catch ex As Exception
                        ' Inside a caller's transaction the error is rethrown before logging.
                        ' Otherwise it is logged and rethrown.
                        If IsTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::ImContracts.Scode")
                        Throw
                    Finally
                        If Not IsTrans Then Con.Dispose()
                    End Try
                End Using
            End If

            ' The cache is updated only after a successful write or when UpdateDB is False, and
            ' only when it holds this Serial. Otherwise it is left as it is, and the next get
            ' loads the row.
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Scode = Value
            End If

        End Set
	End Property

#End Region


#Region "Movedate"
	''' <summary>
	''' Same read-through get and single-column write as the Scode property, for the Movedate
	''' column. A get for another Serial reloads the whole row and replaces the cache.
	''' </summary>
	Public Property Movedate(Serial As Integer, _
					   Optional UpdateDB As Boolean = True, _
					   Optional UpdateInternalObj As Boolean = True, _
					   Optional ByVal DBTrans As SqlTransaction = Nothing _
					   ) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Movedate
            Else
                Dim Info As ImContractInfo = CheckLoaded(LoadItem(Serial), Serial)
                Return Info.Movedate
            End If
        End Get
        Set(ByVal Value As Integer)
            If UpdateDB = True Then
                Dim UpdateQuery As New StringBuilder("Update ImContracts set ")
                Dim ParName As String = GetColumnName(EnumColumns.Movedate)
                ' Only the rows whose Serial equals the argument are changed. A missing serial
                ' updates nothing and raises no error.
                UpdateQuery.Append("[").Append(ParName).Append("]=@").Append(ParName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Con As SqlConnection = Nothing
                Dim IsTrans As Boolean = False

                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    IsTrans = True
                End If
                Using SqlCmd As New SqlCommand(UpdateQuery.ToString(), Con)
                    UpdateQuery = Nothing

                    SqlCmd.Parameters.AddWithValue("@" & ParName, Value)

                    Try
                        If IsTrans Then
                            SqlCmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If

                        SqlCmd.ExecuteNonQuery()

                        If Not IsTrans Then _
                                    Con.Close()
                    Catch ex As Exception
                        ' Inside a transaction the failure is wrapped and rethrown unlogged.
                        ' Otherwise it is logged and the original exception rethrown.
                        If IsTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::ImContracts.Movedate")
                        Throw
                    Finally
                        If Not IsTrans Then Con.Dispose()
                    End Try
                End Using
            End If

            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Movedate = Value
            End If

        End Set
	End Property

#End Region


#Region "Coin"
	''' <summary>
	''' Coin is read and written like Scode. UpdateDB False changes only the cache, and only when
	''' the cache holds this Serial.
	''' </summary>
	Public Property Coin(Serial As Integer, _
					   Optional UpdateDB As Boolean = True, _
					   Optional UpdateInternalObj As Boolean = True, _
					   Optional ByVal DBTrans As SqlTransaction = Nothing _
					   ) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Coin
            Else
                Dim Info As ImContractInfo = CheckLoaded(LoadItem(Serial), Serial)
                Return Info.Coin
            End If
        End Get
        Set(ByVal Value As Integer)
            If UpdateDB = True Then
                Dim UpdateQuery As New StringBuilder("Update ImContracts set ")
                Dim ParName As String = GetColumnName(EnumColumns.Coin)
                UpdateQuery.Append("[").Append(ParName).Append("]=@").Append(ParName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Con As SqlConnection = Nothing
                Dim IsTrans As Boolean = False

                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    IsTrans = True
                End If
                Using SqlCmd As New SqlCommand(UpdateQuery.ToString(), Con)
                    UpdateQuery = Nothing

                    SqlCmd.Parameters.AddWithValue("@" & ParName, Value)

                    Try
                        If IsTrans Then
                            SqlCmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If

                        ' A thrown write skips the cache update below, so DataObj and the table
                        ' stay in agreement.
                        SqlCmd.ExecuteNonQuery()

                        If Not IsTrans Then _
                                    Con.Close()
                    Catch ex As Exception
                        If IsTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::ImContracts.Coin")
                        Throw
                    Finally
                        If Not IsTrans Then Con.Dispose()
                    End Try
                End Using
            End If

            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Coin = Value
            End If

        End Set
	End Property

#End Region


#Region "Coinrate"
	''' <summary>
	''' Coinrate is a Decimal; AddWithValue infers the parameter type from the value passed.
	''' </summary>
	Public Property Coinrate(Serial As Integer, _
					   Optional UpdateDB As Boolean = True, _
					   Optional UpdateInternalObj As Boolean = True, _
					   Optional ByVal DBTrans As SqlTransaction = Nothing _
					   ) As Decimal
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Coinrate
            Else
                Dim Info As ImContractInfo = CheckLoaded(LoadItem(Serial), Serial)
                Return Info.Coinrate
            End If
        End Get
        Set(ByVal Value As Decimal)
            If UpdateDB = True Then
                Dim UpdateQuery As New StringBuilder("Update ImContracts set ")
                Dim ParName As String = GetColumnName(EnumColumns.Coinrate)
                UpdateQuery.Append("[").Append(ParName).Append("]=@").Append(ParName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Con As SqlConnection = Nothing
                Dim IsTrans As Boolean = False

                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    IsTrans = True
                End If
                Using SqlCmd As New SqlCommand(UpdateQuery.ToString(), Con)
                    UpdateQuery = Nothing

                    SqlCmd.Parameters.AddWithValue("@" & ParName, Value)

                    Try
                        If IsTrans Then
                            SqlCmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If

                        SqlCmd.ExecuteNonQuery()

                        If Not IsTrans Then _
                                    Con.Close()
                    Catch ex As Exception
                        If IsTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::ImContracts.Coinrate")
                        Throw
                    Finally
                        If Not IsTrans Then Con.Dispose()
                    End Try
                End Using
            End If

            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Coinrate = Value
            End If

        End Set
	End Property

#End Region


#Region "Remarks"
	''' <summary>
	''' Remarks is a string field. A getter miss returns "" when the loaded column was null, because
	''' ImContractInfo starts its strings as "".
	''' </summary>
	Public Property Remarks(Serial As Integer, _
					   Optional UpdateDB As Boolean = True, _
					   Optional UpdateInternalObj As Boolean = True, _
					   Optional ByVal DBTrans As SqlTransaction = Nothing _
					   ) As String
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Remarks
            Else
                Dim Info As ImContractInfo = CheckLoaded(LoadItem(Serial), Serial)
                Return Info.Remarks
            End If
        End Get
        Set(ByVal Value As String)
            If UpdateDB = True Then
                Dim UpdateQuery As New StringBuilder("Update ImContracts set ")
                Dim ParName As String = GetColumnName(EnumColumns.Remarks)
                UpdateQuery.Append("[").Append(ParName).Append("]=@").Append(ParName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Con As SqlConnection = Nothing
                Dim IsTrans As Boolean = False

                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    IsTrans = True
                End If
                Using SqlCmd As New SqlCommand(UpdateQuery.ToString(), Con)
                    UpdateQuery = Nothing

                    SqlCmd.Parameters.AddWithValue("@" & ParName, Value)

                    Try
                        If IsTrans Then
                            SqlCmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If

                        SqlCmd.ExecuteNonQuery()

                        If Not IsTrans Then _
                                    Con.Close()
                    Catch ex As Exception
                        If IsTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::ImContracts.Remarks")
                        Throw
                    Finally
                        If Not IsTrans Then Con.Dispose()
                    End Try
                End Using
            End If

            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Remarks = Value
            End If

        End Set
	End Property

#End Region


#Region "Name"
	''' <summary>
	''' Name follows the same get and set pattern; a caller's transaction makes the write part of
	''' that transaction, and its connection is not disposed here.
	''' </summary>
	Public Property Name(Serial As Integer, _
					   Optional UpdateDB As Boolean = True, _
					   Optional UpdateInternalObj As Boolean = True, _
					   Optional ByVal DBTrans As SqlTransaction = Nothing _
					   ) As String
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Name
            Else
                Dim Info As ImContractInfo = CheckLoaded(LoadItem(Serial), Serial)
                Return Info.Name
            End If
        End Get
        Set(ByVal Value As String)
            If UpdateDB = True Then
                Dim UpdateQuery As New StringBuilder("Update ImContracts set ")
                Dim ParName As String = GetColumnName(EnumColumns.Name)
                UpdateQuery.Append("[").Append(ParName).Append("]=@").Append(ParName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Con As SqlConnection = Nothing
                Dim IsTrans As Boolean = False

                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    IsTrans = True
                End If
                Using SqlCmd As New SqlCommand(UpdateQuery.ToString(), Con)
                    UpdateQuery = Nothing

                    SqlCmd.Parameters.AddWithValue("@" & ParName, Value)

                    Try
                        If IsTrans Then
                            SqlCmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If

                        SqlCmd.ExecuteNonQuery()

                        If Not IsTrans Then _
                                    Con.Close()
                    Catch ex As Exception
                        If IsTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::ImContracts.Name")
                        Throw
                    Finally
                        If Not IsTrans Then Con.Dispose()
                    End Try
                End Using
            End If

            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Name = Value
            End If

        End Set
	End Property

#End Region


#Region "Code"
	''' <summary>
	''' Code follows the same pattern. UpdateInternalObj False writes the table but leaves a cached
	''' copy with the old value until the next LoadItem.
	''' </summary>
	Public Property Code(Serial As Integer, _
					   Optional UpdateDB As Boolean = True, _
					   Optional UpdateInternalObj As Boolean = True, _
					   Optional ByVal DBTrans As SqlTransaction = Nothing _
					   ) As String
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Code
            Else
                Dim Info As ImContractInfo = CheckLoaded(LoadItem(Serial), Serial)
                Return Info.Code
            End If
        End Get
        Set(ByVal Value As String)
            If UpdateDB = True Then
                Dim UpdateQuery As New StringBuilder("Update ImContracts set ")
                Dim ParName As String = GetColumnName(EnumColumns.Code)
                UpdateQuery.Append("[").Append(ParName).Append("]=@").Append(ParName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Con As SqlConnection = Nothing
                Dim IsTrans As Boolean = False

                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    IsTrans = True
                End If
                Using SqlCmd As New SqlCommand(UpdateQuery.ToString(), Con)
                    UpdateQuery = Nothing

                    SqlCmd.Parameters.AddWithValue("@" & ParName, Value)

                    Try
                        If IsTrans Then
                            SqlCmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If

                        SqlCmd.ExecuteNonQuery()

                        If Not IsTrans Then _
                                    Con.Close()
                    Catch ex As Exception
                        If IsTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::ImContracts.Code")
                        Throw
                    Finally
                        If Not IsTrans Then Con.Dispose()
                    End Try
                End Using
            End If

            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Code = Value
            End If

        End Set
	End Property

#End Region


#Region "Status"
	''' <summary>
	''' Status follows the same pattern, with an Integer value.
	''' </summary>
	Public Property Status(Serial As Integer, _
					   Optional UpdateDB As Boolean = True, _
					   Optional UpdateInternalObj As Boolean = True, _
					   Optional ByVal DBTrans As SqlTransaction = Nothing _
					   ) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Status
            Else
                Dim Info As ImContractInfo = CheckLoaded(LoadItem(Serial), Serial)
                Return Info.Status
            End If
        End Get
        Set(ByVal Value As Integer)
            If UpdateDB = True Then
                Dim UpdateQuery As New StringBuilder("Update ImContracts set ")
                Dim ParName As String = GetColumnName(EnumColumns.Status)
                UpdateQuery.Append("[").Append(ParName).Append("]=@").Append(ParName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Con As SqlConnection = Nothing
                Dim IsTrans As Boolean = False

                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    IsTrans = True
                End If
                Using SqlCmd As New SqlCommand(UpdateQuery.ToString(), Con)
                    UpdateQuery = Nothing

                    SqlCmd.Parameters.AddWithValue("@" & ParName, Value)

                    Try
                        If IsTrans Then
                            SqlCmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If

                        SqlCmd.ExecuteNonQuery()

                        If Not IsTrans Then _
                                    Con.Close()
                    Catch ex As Exception
                        If IsTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::ImContracts.Status")
                        Throw
                    Finally
                        If Not IsTrans Then Con.Dispose()
                    End Try
                End Using
            End If

            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Status = Value
            End If

        End Set
	End Property

#End Region


#Region "Servernow"
	''' <summary>
	''' SaveData does not pass Servernow. Within this class, only this setter and UpdateDataTable,
	''' when Servernow is among its Columns, write it.
	''' </summary>
	Public Property Servernow(Serial As Integer, _
					   Optional UpdateDB As Boolean = True, _
					   Optional UpdateInternalObj As Boolean = True, _
					   Optional ByVal DBTrans As SqlTransaction = Nothing _
					   ) As Date
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Servernow
            Else
                Dim Info As ImContractInfo = CheckLoaded(LoadItem(Serial), Serial)
                Return Info.Servernow
            End If
        End Get
        Set(ByVal Value As Date)
            If UpdateDB = True Then
                Dim UpdateQuery As New StringBuilder("Update ImContracts set ")
                Dim ParName As String = GetColumnName(EnumColumns.Servernow)
                UpdateQuery.Append("[").Append(ParName).Append("]=@").Append(ParName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Con As SqlConnection = Nothing
                Dim IsTrans As Boolean = False

                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    IsTrans = True
                End If
                Using SqlCmd As New SqlCommand(UpdateQuery.ToString(), Con)
                    UpdateQuery = Nothing

                    SqlCmd.Parameters.AddWithValue("@" & ParName, Value)

                    Try
                        If IsTrans Then
                            SqlCmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If

                        SqlCmd.ExecuteNonQuery()

                        If Not IsTrans Then _
                                    Con.Close()
                    Catch ex As Exception
                        If IsTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::ImContracts.Servernow")
                        Throw
                    Finally
                        If Not IsTrans Then Con.Dispose()
                    End Try
                End Using
            End If

            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Servernow = Value
            End If

        End Set
	End Property

#End Region


#Region "Supplier"
	''' <summary>
	''' Supplier follows the same pattern, with an Integer value.
	''' </summary>
	Public Property Supplier(Serial As Integer, _
					   Optional UpdateDB As Boolean = True, _
					   Optional UpdateInternalObj As Boolean = True, _
					   Optional ByVal DBTrans As SqlTransaction = Nothing _
					   ) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Supplier
            Else
                Dim Info As ImContractInfo = CheckLoaded(LoadItem(Serial), Serial)
                Return Info.Supplier
            End If
        End Get
        Set(ByVal Value As Integer)
            If UpdateDB = True Then
                Dim UpdateQuery As New StringBuilder("Update ImContracts set ")
                Dim ParName As String = GetColumnName(EnumColumns.Supplier)
                UpdateQuery.Append("[").Append(ParName).Append("]=@").Append(ParName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Con As SqlConnection = Nothing
                Dim IsTrans As Boolean = False

                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    IsTrans = True
                End If
                Using SqlCmd As New SqlCommand(UpdateQuery.ToString(), Con)
                    UpdateQuery = Nothing

                    SqlCmd.Parameters.AddWithValue("@" & ParName, Value)

                    Try
                        If IsTrans Then
                            SqlCmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If

                        SqlCmd.ExecuteNonQuery()

                        If Not IsTrans Then _
                                    Con.Close()
                    Catch ex As Exception
                        If IsTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::ImContracts.Supplier")
                        Throw
                    Finally
                        If Not IsTrans Then Con.Dispose()
                    End Try
                End Using
            End If

            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Supplier = Value
            End If

        End Set
	End Property

#End Region


#End Region

#Region "Query Helpers"

	''' <summary>
	''' Maps each column member to its column name. NoColumnName gives "", which Getfilters takes as
	''' "no column". Any other value falls back to the enum's own text, so an undefined value such
	''' as 42 becomes "42".
	''' </summary>
	Public Function GetColumnName(Col As EnumColumns) As String
		Select Case Col
			Case EnumColumns.Serial
				Return "Serial"
			Case EnumColumns.Scode
				Return "Scode"
			Case EnumColumns.Movedate
				Return "Movedate"
			Case EnumColumns.Coin
				Return "Coin"
			Case EnumColumns.Coinrate
				Return "Coinrate"
			Case EnumColumns.Remarks
				Return "Remarks"
			Case EnumColumns.Name
				Return "Name"
			Case EnumColumns.Code
				Return "Code"
			Case EnumColumns.Status
				Return "Status"
			Case EnumColumns.Servernow
				Return "Servernow"
			Case EnumColumns.Supplier
				Return "Supplier"
			Case EnumColumns.NoColumnName
				Return ""
			Case Else
				Return Col.ToString()
		End Select
	End Function

	''' <summary>
	''' Builds the ORDER BY tail. Example: [Name desc, Code] gives " order by [Name] desc,[Code]",
	''' RandomResults alone gives " order by newid() ", and Nothing or an empty list without
	''' RandomResults gives "".
	''' </summary>
	Private Function GetSortQuery(SortCols As List(Of SortColumn), Optional RandomResults As Boolean = False) As String
		Dim SortQuery As New StringBuilder
		With SortQuery
			If Not IsNothing(SortCols) AndAlso SortCols.Count > 0 Then
				.Append(" order by ")
				For Each SortCol In SortCols
					.Append("[").Append(GetColumnName(SortCol.Column)).Append("]").Append(IIf(SortCol.IsDesc, " desc", "")).Append(",")
				Next
				.Remove(.Length - 1, 1)
			End If

			If RandomResults Then
				If SortQuery.Length > 0 Then
					' newid() yields a new value for each row. After the listed columns it
					' shuffles ties; on its own it shuffles all rows.
					.Append(",").Append("newid()")
				Else
					.Append(" order by newid() ")
				End If
			End If
		End With
		Return SortQuery.ToString()
	End Function

	''' <summary>
	''' Builds the WHERE tail appended after Serial&lt;&gt;0. Each enabled filter emits its
	''' connector, optional opening bracket, column, operation and value, then closing brackets. Int
	''' and list values are written into the SQL text, and other kinds go into PList as parameters.
	''' </summary>
	Private Function Getfilters(Filters As List(Of Criteria), ByRef PList As List(Of SqlParameter)) As String
		Dim FilterQuery As New StringBuilder
		Dim IsEnabled As Boolean
		If Not IsNothing(Filters) Then
			With FilterQuery
				IsEnabled = True
				For Each Filter As Criteria In Filters
					IsEnabled = True
					' A range filter whose Enable is False is skipped entirely, together with its
					' connector and any bracket it carries.
					If Filter.DataType = EnumDataType.RangeValues AndAlso Not IsNothing(Filter.KeyValue) Then _
						IsEnabled = CType(Filter.KeyValue, RangeInfo).Enable

					If IsEnabled Then
						Select Case Filter.ConditionType
							Case EnumCondition_And_Or.And_
								.Append(" and ")
							Case EnumCondition_And_Or.OR_
								.Append(" or ")
							Case EnumCondition_And_Or.Empty_
						End Select

						If Filter.Position = EnumConditionPosition.OpenBracket Then .Append("(")
						' For Contains, the operation text opens a call around the column and
						' value, and the parenthesis opened here is closed after the value.
						If Filter.Operation = EnumOperation.Contains Then .Append(GetOperation(Filter.Operation)).Append("(")
						' With NoColumnName no column is written, so a filter can add just a
						' connector, brackets and a value.
						If Filter.ColName <> EnumColumns.NoColumnName Then .Append(GetColumnName(Filter.ColName))

						Select Case Filter.Operation
							Case EnumOperation.Contains
								.Append(", ")
							Case EnumOperation.NO_Operation
							Case Else
								.Append(GetOperation(Filter.Operation))
						End Select

						Select Case Filter.DataType
							Case EnumDataType.Txt
								If Filter.Operation = EnumOperation.Contains Then
									' The parameter is named after the column and numbered by its
									' place in PList, so one query can hold several Txt filters
									' per column.
									PList.Add(New SqlParameter("@" & GetColumnName(Filter.ColName) & PList.Count, GetSearchQuery(Filter.KeyValue.ToString(), Filter.ContainsType)))
								Else
									PList.Add(New SqlParameter("@" & GetColumnName(Filter.ColName) & PList.Count, Filter.KeyValue.ToString()))
								End If
								' The number is the index of the parameter just added. Example:
								' with two parameters already in PList, a Name filter adds @Name2
								' and writes "@Name2".
								.Append("@").Append(GetColumnName(Filter.ColName)).Append(PList.Count - 1)
							Case EnumDataType.ListOfInteger
								' The list's text is put into the SQL as it is, with no parameter.
								.Append(GetSerialsStrFromList(CType(Filter.KeyValue, List(Of Integer))))
							Case EnumDataType.Int
								' Int values go into the text as literal numbers, after CInt.
								.Append(CInt(Filter.KeyValue))
							Case EnumDataType.RangeValues
								If IsEnabled Then
									Dim Range As RangeInfo = CType(Filter.KeyValue, RangeInfo)
									' Each bound gets its own parameter, named as the Txt ones are, so
									' the text reads like "@Movedate0 And @Movedate1".
									PList.Add(New SqlParameter("@" & GetColumnName(Filter.ColName) & PList.Count, Range.FromValue))
									PList.Add(New SqlParameter("@" & GetColumnName(Filter.ColName) & PList.Count, Range.ToValue))
									.Append("@").Append(GetColumnName(Filter.ColName)).Append(PList.Count - 2).Append(" And @").Append(GetColumnName(Filter.ColName)).Append(PList.Count - 1)
									Range = Nothing
								End If
							Case EnumDataType.No_DATA
							Case Else
								' Any other data type becomes one parameter holding KeyValue
								' unchanged.
								PList.Add(New SqlParameter("@" & GetColumnName(Filter.ColName) & PList.Count, Filter.KeyValue))
								.Append("@").Append(GetColumnName(Filter.ColName)).Append(PList.Count - 1)
						End Select

						If Filter.Operation = EnumOperation.Contains Then .Append(")")
						' A close bracket comes after the Contains parenthesis, so a bracketed
						' group can end on a Contains filter.
						If Filter.Position = EnumConditionPosition.CloseBracket Then .Append(")")
					End If
				Next
			End With
		End If
		Return FilterQuery.ToString()
	End Function

	''' <summary>
	''' Turns free text into the search condition that a Contains filter passes as a parameter.
	''' Outside quotes, words are joined by " And " or " Or " according to ContainsType. Inside a
	''' quoted phrase they are joined by " near ". Example: red "big car" gives red And "big near
	''' car". With Empty_ no joiner is added and the words run together.
	''' </summary>
	Private Function GetSearchQuery(Str As String, Optional ContainsType As EnumCondition_And_Or = EnumCondition_And_Or.And_) As String
		Dim i As Integer
		Dim IsQuoted As Boolean
		Dim Words() As String
		Dim SearchQuery As New StringBuilder
		' Splitting on spaces drops empty entries, so repeated spaces yield no empty terms.
		Words = Str.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
		i = 0
		IsQuoted = False
		With SearchQuery
			While i < Words.Length
				If i <> 0 Then
					If IsQuoted Then
						' A word that is a lone quote mark gets no " near " on either side, so a
						' spaced-out quote does not produce a stray operator.
						If Not (Words(i - 1) = """") And Not (Words(i) = """") Then .Append(" near ")
					Else
						Select Case ContainsType
							Case EnumCondition_And_Or.And_
								.Append(" And ")
							Case EnumCondition_And_Or.OR_
								.Append(" Or ")
						End Select
					End If
				End If

				' A word holding an odd number of quotes toggles the quoted state, so the opening
				' and closing words both count. An odd number of such words leaves the rest of the
				' string quoted.
				If (Words(i).Length - Words(i).Replace("""", "").Length) Mod 2 = 1 Then
					' Flips the quoted state: the opening word switches it on and the closing word
					' switches it off.
					If IsQuoted Then
						IsQuoted = False
					Else
						IsQuoted = True
					End If
				End If
				.Append(Words(i))
				i += 1
			End While
		End With
		Return SearchQuery.ToString()
	End Function

	''' <summary>
	''' Removes the listed words and single characters, matched case-insensitively as whole words,
	''' each with at most one space on either side, and puts one space in place of each. Example:
	''' "About the contract" becomes "  contract", then " contract", then "contract".
	''' </summary>
	Public Function StripNoiseWords(s As String) As String
		Dim NoisePattern As String = "\s?\b(?:about|1|after|2|all|also|3|an|4|and|5|another|6|any|7|are|8|as|9|at|0|be|$|because|been|before|being|between|both|but|by|came|can|come|could|did|do|does|each|else|for|from|get|got|has|had|he|have|her|here|him|himself|his|how|if|in|into|is|it|its|just|like|make|many|me|might|more|most|much|must|my|never|no|now|of|on|only|or|other|our|out|over|re|said|same|see|should|since|so|some|still|such|take|than|that|the|their|them|then|there|these|they|this|those|through|to|too|under|up|use|very|want|was|way|we|well|were|what|when|where|which|while|who|will|with|would|you|your|a|b|c|d|e|f|g|h|i|j|k|l|m|n|o|p|q|r|s|t|u|v|w|x|y|z)\b\s?"
		Dim Result As String = Regex.Replace(s, NoisePattern, " ", RegexOptions.IgnoreCase)
		' Replacements leave runs of spaces; they are collapsed to one before the final trim.
		Result = Regex.Replace(Result, "\s+", " ")
		Return Result.Trim()
	End Function

#End Region

#Region "IDisposable Support"

	''' <summary>
	''' The only state this class releases is the cached DataObj. Connections are created and
	''' disposed within each call.
	''' </summary>
	Protected Overridable Sub Dispose(disposing As Boolean)
		If Not disposedValue Then
			DataObj = Nothing
		End If
		disposedValue = True
	End Sub

	Public Sub Dispose() Implements IDisposable.Dispose
		Dispose(True)
		GC.SuppressFinalize(Me)
	End Sub

#End Region

#Region "Class Info & Enums"

	''' <summary>
	''' NoColumnName gets the next value, 11. It maps to "" and marks a filter or sort entry that
	''' names no column.
	''' </summary>
	Public Enum EnumColumns
		Serial = 0
		Scode = 1
		Movedate = 2
		Coin = 3
		Coinrate = 4
		Remarks = 5
		Name = 6
		Code = 7
		Status = 8
		Servernow = 9
		Supplier = 10
		NoColumnName

	End Enum
	''' <summary>
	''' One ImContracts row. Strings start as "", so a null or unread column gives "" rather than
	''' Nothing.
	''' </summary>
	Public Class ImContractInfo

		Public Serial As Integer
		Public Scode As Integer
		Public Movedate As Integer
		Public Coin As Integer
		Public Coinrate As Decimal
		Public Remarks As String = ""
		Public Name As String = ""
		Public Code As String = ""
		Public Status As Integer
		Public Servernow As Date
		Public Supplier As Integer

        Public Sub New()

        End Sub
	End Class

	''' <summary>
	''' One WHERE piece for Getfilters: connector, optional bracket, column, operation and value.
	''' The "= Nothing" initialisers give each enum field its zero value.
	''' </summary>
	Public Class Criteria
		Public ColName As EnumColumns = Nothing
		Public DataType As EnumDataType = Nothing
		''' <summary>
		''' KeyValue must suit DataType: a RangeInfo for RangeValues, a List(Of Integer) for
		''' ListOfInteger, and a number for Int.
		''' </summary>
		Public KeyValue As Object = New Object
		Public Operation As EnumOperation = Nothing
		Public ConditionType As EnumCondition_And_Or = Nothing
		Public Position As EnumConditionPosition = Nothing
		''' <summary>
		''' Used only by Txt filters with the Contains operation, to choose And or Or between search
		''' words.
		''' </summary>
		Public ContainsType As EnumCondition_And_Or


		Public Sub New()

		End Sub


		''' <summary>
		''' The defaults join the filter with " and ", add no brackets, and join Contains words with
		''' " And ".
		''' </summary>
		Public Sub New(Column As EnumColumns, DataType_ As EnumDataType, Value As Object, Operation_ As EnumOperation, _
					   Optional CondType As EnumCondition_And_Or = EnumCondition_And_Or.And_ _
					   , Optional ConditionPosition As EnumConditionPosition = EnumConditionPosition.NoBrackets, _
					   Optional ContainsSearchType As EnumCondition_And_Or = EnumCondition_And_Or.And_)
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
	''' One ORDER BY entry for GetSortQuery. The column is bracketed, and IsDesc appends " desc".
	''' </summary>
	Public Class SortColumn
		Public Column As EnumColumns
		Public IsDesc As Boolean = False

		Public Sub New(Col As EnumColumns, Optional IsDescending As Boolean = False)
			Column = Col
			IsDesc = IsDescending
		End Sub
	End Class

#End Region

End Class
