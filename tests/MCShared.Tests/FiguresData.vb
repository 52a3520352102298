Imports System.Data.SqlClient
Imports MC_Shared

''' <summary>
''' The data the report and costing tests put in: rows written straight into the MC database on the
''' SQL Server stand-in (the session from CoreSession), each test with masters (clients, items,
''' stores ...) and days of its own, so the figures a report gives for them are the test's alone.
''' </summary>
Friend Module FiguresData

    ''' <summary>Sets the session (CoreSession.StartSession) and gives a first day of the test's own.</summary>
    Friend Function StartFigures() As Integer
        CoreSession.StartSession()
        Return 40000 + CoreSession.CoreKey() Mod 20000
    End Function

    ''' <summary>
    ''' Inserts a row (column, value, column, value ...) and gives back its identity (0 for a table
    ''' without one).
    ''' </summary>
    Friend Function FigPut(ByVal Table As String, ByVal ParamArray ColumnsAndValues() As Object) As Integer
        Dim Cols As New List(Of String), Pars As New List(Of String)
        Using Cn As New SqlConnection(CoreSession.CoreConStr())
            Using Cmd As New SqlCommand("", Cn)
                For i As Integer = 0 To ColumnsAndValues.Length - 1 Step 2
                    Cols.Add("[" & CStr(ColumnsAndValues(i)) & "]")
                    Pars.Add("@p" & i)
                    Cmd.Parameters.AddWithValue("@p" & i, ColumnsAndValues(i + 1))
                Next
                Cmd.CommandText = "insert into [" & Table & "] (" & String.Join(",", Cols) & ") values (" & String.Join(",", Pars) & "); select scope_identity()"
                Cn.Open()
                Dim Id As Object = Cmd.ExecuteScalar()
                Return If(IsDBNull(Id) OrElse Id Is Nothing, 0, CInt(Id))
            End Using
        End Using
    End Function

    ''' <summary>A master row with a name of its own (clients, suppliers, stores, safes ...).</summary>
    Friend Function FigMaster(ByVal Table As String, ByVal ParamArray MoreColumnsAndValues() As Object) As Integer
        Dim All As New List(Of Object) From {"name", Table & " " & CoreSession.CoreKey(), "status", 1}
        All.AddRange(MoreColumnsAndValues)
        Return FigPut(Table, All.ToArray)
    End Function

    ''' <summary>A document (its type, day, side, store; more columns as pairs).</summary>
    Friend Function FigDoc(ByVal DocType As SystemEnums.EnumDocTypes, ByVal Day As Integer, ByVal Side As Integer, ByVal Store As Integer, ByVal Amount As Decimal, ByVal ParamArray MoreColumnsAndValues() As Object) As Integer
        Dim All As New List(Of Object) From {"doctype", CInt(DocType), "movedate", Day, "code", CoreSession.CoreKey() Mod 100000, "sidecode", Side, "store", Store,
                                             "amount", Amount, "salestaxes", 0D, "discount", 0D, "additions", 0D, "hasmovement", 1,
                                             "InventorySideCode", 0, "remarks", "", "scode", 1, "movetext", "", "basedocument", 0, "salesman", 0, "pos", 0, "posunpaid", 0D,
                                             "safemove", 0, "discount1", 0D, "discount2", 0D, "discount3", 0D, "duedate", Day, "docclass", 0, "shift", 0, "cc", 0,
                                             "coin", 1, "coinrate", 1D, "activity", 0}
        Return FigPut("documents", Merge(All, MoreColumnsAndValues))
    End Function

    ''' <summary>An item move of a document: in (Qty > 0) or out (Qty &lt; 0) at a price.</summary>
    Friend Function FigMove(ByVal Document As Integer, ByVal Day As Integer, ByVal Store As Integer, ByVal Item As Integer, ByVal Qty As Decimal, ByVal Price As Decimal) As Integer
        Return FigPut("itemmoves", "document", Document, "movedate", Day, "store", Store, "itemcode", Item,
                   "qtyin", If(Qty > 0, Qty, 0D), "qtyout", If(Qty < 0, -Qty, 0D), "price", Price, "discount", 0D, "salestaxes", 0D, "c1", 0, "c2", 0)
    End Function

    ''' <summary>A standard, active item.</summary>
    Friend Function FigItem(ByVal ParamArray MoreColumnsAndValues() As Object) As Integer
        Dim All As New List(Of Object) From {"itemtype", CInt(SystemEnums.ItemType.StandardItem), "code", "I" & CoreSession.CoreKey()}
        All.AddRange(MoreColumnsAndValues)
        Return FigMaster("items", All.ToArray)
    End Function

    ''' <summary>A client ledger move (cmoves): invoices, payments, discount, returned, as pairs.</summary>
    Friend Function FigClientMove(ByVal Client As Integer, ByVal Day As Integer, ByVal ParamArray ColumnsAndValues() As Object) As Integer
        Dim All As New List(Of Object) From {"client", Client, "movedate", Day, "invoices", 0D, "payments", 0D, "discount", 0D, "returned", 0D,
                                             "movecode", 0, "document", 0, "sourcedoc", 0, "safemove", 0, "guard", 0, "bankmove", 0, "recno", 0, "adjustment", 0, "coin", 1, "coinrate", 1D}
        Return FigPut("cmoves", Merge(All, ColumnsAndValues))
    End Function

    ''' <summary>Pairs laid over defaults: a column given again replaces its default.</summary>
    Private Function Merge(ByVal Defaults As List(Of Object), ByVal Given() As Object) As Object()
        For i As Integer = 0 To Given.Length - 1 Step 2
            Dim At As Integer = Defaults.FindIndex(Function(x) TypeOf x Is String AndAlso String.Equals(CStr(x), CStr(Given(i)), StringComparison.OrdinalIgnoreCase))
            If At >= 0 AndAlso At Mod 2 = 0 Then
                Defaults(At + 1) = Given(i + 1)
            Else
                Defaults.Add(Given(i)) : Defaults.Add(Given(i + 1))
            End If
        Next
        Return Defaults.ToArray
    End Function

    ''' <summary>The one row of a report table whose column equals the value.</summary>
    Friend Function FigRow(ByVal Tbl As DataTable, ByVal Column As String, ByVal Value As Object) As DataRow
        Xunit.Assert.NotNull(Tbl)
        Dim Rows As DataRow() = Tbl.Select(Column & "=" & CStr(Value))
        Xunit.Assert.Single(Rows)
        Return Rows(0)
    End Function

End Module
