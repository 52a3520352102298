' Stand-in for SQL Server (which can't be had): translates T-SQL statements, as parsed by ScriptDom,
' into SQLite's SQL, and works out the SQL Server type of each expression and result column.
Imports System.Text
Imports Microsoft.SqlServer.TransactSql.ScriptDom

''' <summary>
''' Translates one statement at a time. Variables become SQLite parameters of the same name (lower
''' case), collected in Params; T-SQL functions SQLite lacks go through the "ss" function (Functions.vb).
''' </summary>
Public Class Translator
    Private ReadOnly S As Session
    Private ReadOnly F As Frame
    Public ReadOnly Params As New HashSet(Of String)
    ''' <summary>Each variable's spelling in the statement, for error messages.</summary>
    Public ReadOnly Spelled As New Dictionary(Of String, String)
    ''' <summary>Row sources of the queries being translated, innermost last, for column types.</summary>
    Private ReadOnly Scopes As New List(Of List(Of Source))
    Private ReadOnly Ctes As New Dictionary(Of String, List(Of ResultColumn))(StringComparer.OrdinalIgnoreCase)

    Private Class Source
        Public [Alias] As String
        Public Name As String
        Public Cols As List(Of ResultColumn)
    End Class

    Public Sub New(s As Session, f As Frame)
        Me.S = s : Me.F = f
    End Sub

    Public Shared Function Id(name As String) As String
        Return """" & name.Replace("""", """""") & """"
    End Function

    Public Shared Function Unsupported(what As String) As SqlError
        Return New SqlError(40000, "The SQL Server stand-in does not support " & what & ".")
    End Function

    Public Shared Function Quote(s As String) As String
        Return "'" & s.Replace("'", "''") & "'"
    End Function

    ''' <summary>The name of a table as SQLite knows it: schema and database parts dropped.</summary>
    Public Shared Function TableName(o As SchemaObjectName) As String
        ' Schema and database parts are dropped, so dbo.T and sales.T name the same SQLite table
        ' here, unlike SQL Server, which keeps a separate table for each schema.
        Return o.BaseIdentifier.Value
    End Function

#Region "Statements"
    Public Function SelectSql(st As SelectStatement) As String
        Return WithSql(st.WithCtesAndXmlNamespaces) & Query(st.QueryExpression)
    End Function

    Private Function WithSql(w As WithCtesAndXmlNamespaces) As String
        If w Is Nothing OrElse w.CommonTableExpressions.Count = 0 Then Return ""
        Dim sb As New StringBuilder("WITH ")
        For Each c In w.CommonTableExpressions
            If sb.Length > 5 Then sb.Append(", ")
            sb.Append(Id(c.ExpressionName.Value))
            If c.Columns.Count > 0 Then sb.Append(" (").Append(String.Join(", ", c.Columns.Select(Function(x) Id(x.Value)))).Append(")")
            Ctes(c.ExpressionName.Value) = Nothing
            sb.Append(" AS (").Append(Query(c.QueryExpression)).Append(")")
            Dim cols = Columns(c.QueryExpression)
            If cols IsNot Nothing AndAlso c.Columns.Count = cols.Count Then
                For k = 0 To cols.Count - 1
                    cols(k) = New ResultColumn(c.Columns(k).Value, cols(k).Type)
                Next
            End If
            Ctes(c.ExpressionName.Value) = cols
        Next
        Return sb.Append(" ").ToString
    End Function

    Public Function Query(q As QueryExpression) As String
        Select Case True
            Case TypeOf q Is QuerySpecification : Return Spec(CType(q, QuerySpecification))
            Case TypeOf q Is QueryParenthesisExpression
                Return "SELECT * FROM (" & Query(CType(q, QueryParenthesisExpression).QueryExpression) & ")"
            Case TypeOf q Is BinaryQueryExpression
                Dim b = CType(q, BinaryQueryExpression)
                Dim op = Select_(b.BinaryQueryExpressionType, "UNION", "EXCEPT", "INTERSECT") & If(b.All, " ALL", "")
                Dim sb As New StringBuilder
                sb.Append(Member(b.FirstQueryExpression)).Append(" ").Append(op).Append(" ").Append(Member(b.SecondQueryExpression))
                If b.OrderByClause IsNot Nothing Then sb.Append(OrderBy(b.OrderByClause))
                If b.OffsetClause IsNot Nothing Then sb.Append(Offset(b.OffsetClause))
                Return sb.ToString
        End Select
        Throw Unsupported(q.GetType.Name)
    End Function

    Private Shared Function Select_(t As BinaryQueryExpressionType, union As String, except As String, intersect As String) As String
        Return If(t = BinaryQueryExpressionType.Union, union, If(t = BinaryQueryExpressionType.Except, except, intersect))
    End Function

    ''' <summary>A member of UNION/EXCEPT: SQLite allows no ORDER BY or LIMIT there, so such a member becomes a subquery.</summary>
    Private Function Member(q As QueryExpression) As String
        Dim s = TryCast(q, QuerySpecification)
        If s IsNot Nothing AndAlso (s.TopRowFilter IsNot Nothing OrElse s.OrderByClause IsNot Nothing) Then Return "SELECT * FROM (" & Query(q) & ")"
        If TypeOf q Is QueryParenthesisExpression Then Return Member(CType(q, QueryParenthesisExpression).QueryExpression)
        Return Query(q)
    End Function

    Private Function Spec(q As QuerySpecification) As String
        Dim sb As New StringBuilder("SELECT ")
        If q.UniqueRowFilter = UniqueRowFilter.Distinct Then sb.Append("DISTINCT ")
        PushScope(q.FromClause)
        Try
            Dim first = True
            For Each el In q.SelectElements
                If Not first Then sb.Append(", ")
                first = False
                Select Case True
                    Case TypeOf el Is SelectStarExpression
                        Dim st = CType(el, SelectStarExpression)
                        If st.Qualifier IsNot Nothing Then sb.Append(Id(st.Qualifier.Identifiers.Last.Value)).Append(".")
                        sb.Append("*")
                    Case TypeOf el Is SelectScalarExpression
                        Dim sc = CType(el, SelectScalarExpression)
                        sb.Append(Expr(sc.Expression))
                        If sc.ColumnName IsNot Nothing Then
                            sb.Append(" AS ").Append(Id(sc.ColumnName.Value))
                        ElseIf Not TypeOf sc.Expression Is ColumnReferenceExpression Then
                            sb.Append(" AS ").Append(Id(""))
                        End If
                    Case TypeOf el Is SelectSetVariable
                        sb.Append(Expr(CType(el, SelectSetVariable).Expression))
                    Case Else : Throw Unsupported(el.GetType.Name)
                End Select
            Next
            If q.FromClause IsNot Nothing Then
                sb.Append(" FROM ").Append(String.Join(", ", q.FromClause.TableReferences.Select(Function(t) TableRef(t))))
            End If
            If q.WhereClause IsNot Nothing Then sb.Append(" WHERE ").Append(Pred(q.WhereClause.SearchCondition))
            If q.GroupByClause IsNot Nothing Then
                sb.Append(" GROUP BY ").Append(String.Join(", ", q.GroupByClause.GroupingSpecifications.Select(
                    Function(g)
                        If TypeOf g Is ExpressionGroupingSpecification Then Return Expr(CType(g, ExpressionGroupingSpecification).Expression)
                        Throw Unsupported(g.GetType.Name)
                    End Function)))
            End If
            If q.HavingClause IsNot Nothing Then sb.Append(" HAVING ").Append(Pred(q.HavingClause.SearchCondition))
            If q.OrderByClause IsNot Nothing Then sb.Append(OrderBy(q.OrderByClause))
            ' WITH TIES is never read, so TOP n WITH TIES returns exactly n rows here, while SQL
            ' Server adds the rows tied with the last one on the ORDER BY values.
            If q.TopRowFilter IsNot Nothing Then
                ' TOP ... PERCENT raises an error here, though SQL Server returns that percentage
                ' of the rows.
                If q.TopRowFilter.Percent Then Throw Unsupported("TOP ... PERCENT")
                sb.Append(" LIMIT ").Append(Expr(q.TopRowFilter.Expression))
            ElseIf q.OffsetClause IsNot Nothing Then
                sb.Append(Offset(q.OffsetClause))
            End If
        Finally
            Scopes.RemoveAt(Scopes.Count - 1)
        End Try
        Return sb.ToString
    End Function

    Private Function Offset(o As OffsetClause) As String
        Return " LIMIT " & If(o.FetchExpression Is Nothing, "-1", Expr(o.FetchExpression)) & " OFFSET " & Expr(o.OffsetExpression)
    End Function

    Private Function OrderBy(o As OrderByClause) As String
        Return " ORDER BY " & String.Join(", ", o.OrderByElements.Select(Function(e) Expr(e.Expression) & If(e.SortOrder = SortOrder.Descending, " DESC", "")))
    End Function

    Public Function TableRef(t As TableReference) As String
        Select Case True
            Case TypeOf t Is NamedTableReference
                Dim n = CType(t, NamedTableReference)
                Dim sys = SystemView(n.SchemaObject)
                Dim a = If(n.Alias IsNot Nothing, n.Alias.Value, Nothing)
                If sys IsNot Nothing Then Return "(" & sys & ") AS " & Id(If(a, n.SchemaObject.BaseIdentifier.Value))
                Return Id(TableName(n.SchemaObject)) & If(a IsNot Nothing, " AS " & Id(a), "")
            Case TypeOf t Is QualifiedJoin
                Dim j = CType(t, QualifiedJoin)
                Dim kind = Choose(CInt(j.QualifiedJoinType) + 1, "JOIN", "LEFT JOIN", "RIGHT JOIN", "FULL JOIN")
                Return TableRef(j.FirstTableReference) & " " & kind & " " & TableRef(j.SecondTableReference) & " ON " & Pred(j.SearchCondition)
            Case TypeOf t Is UnqualifiedJoin
                Dim j = CType(t, UnqualifiedJoin)
                ' CROSS APPLY and OUTER APPLY raise an error here, though SQL Server supports
                ' both.
                If j.UnqualifiedJoinType <> UnqualifiedJoinType.CrossJoin Then Throw Unsupported("CROSS/OUTER APPLY")
                Return TableRef(j.FirstTableReference) & " CROSS JOIN " & TableRef(j.SecondTableReference)
            Case TypeOf t Is QueryDerivedTable
                Dim d = CType(t, QueryDerivedTable)
                Dim inner = Query(d.QueryExpression)
                If d.Columns.Count > 0 Then
                    inner = "WITH " & Id("__dt") & " (" & String.Join(", ", d.Columns.Select(Function(c) Id(c.Value))) & ") AS (" & inner & ") SELECT * FROM " & Id("__dt")
                End If
                Return "(" & inner & ") AS " & Id(d.Alias.Value)
            Case TypeOf t Is JoinParenthesisTableReference
                Return "(" & TableRef(CType(t, JoinParenthesisTableReference).Join) & ")"
            Case TypeOf t Is InlineDerivedTable
                Dim d = CType(t, InlineDerivedTable)
                Dim rows = String.Join(", ", d.RowValues.Select(Function(r) "(" & String.Join(", ", r.ColumnValues.Select(Function(v) Expr(v))) & ")"))
                Dim cols = String.Join(", ", d.Columns.Select(Function(c, k) "column" & (k + 1) & " AS " & Id(c.Value)))
                Return "(SELECT " & cols & " FROM (VALUES " & rows & ")) AS " & Id(d.Alias.Value)
            Case TypeOf t Is VariableTableReference
                Dim v = CType(t, VariableTableReference)
                Return Id(v.Variable.Name.ToLowerInvariant) & If(v.Alias IsNot Nothing, " AS " & Id(v.Alias.Value), "")
        End Select
        Throw Unsupported(t.GetType.Name)
    End Function

    ''' <summary>The catalogue views that scripts ask (sys.tables, INFORMATION_SCHEMA.TABLES...), over SQLite's own.</summary>
    Private Function SystemView(o As SchemaObjectName) As String
        Dim schema = If(o.SchemaIdentifier Is Nothing, "", o.SchemaIdentifier.Value.ToLowerInvariant)
        Dim name = o.BaseIdentifier.Value.ToLowerInvariant
        ' Every object gets schema_id 1 and type 'U' or 'V' only, while SQL Server's sys.objects
        ' reports each object's own schema and also lists constraints under codes such as 'PK',
        ' 'F' or 'D'.
        Const objects = "SELECT name, rowid AS object_id, CASE type WHEN 'table' THEN 'U' ELSE 'V' END AS type, 1 AS schema_id FROM sqlite_master WHERE type IN ('table','view') AND name NOT LIKE 'sqlite%' AND name NOT LIKE '\_\_ss%' ESCAPE '\'"
        Const modules = "SELECT name, 100000 + rowid AS object_id, kind AS type, 1 AS schema_id FROM __ss_modules WHERE kind <> 'V'"
        If schema = "sys" Then
            Select Case name
                Case "objects", "all_objects" : Return objects & " UNION ALL " & modules
                Case "tables" : Return objects & " AND type = 'table'"
                Case "views" : Return objects & " AND type = 'view'"
                Case "procedures" : Return modules & " AND kind = 'P'"
                Case "columns"
                    Return "SELECT m.rowid AS object_id, p.name AS name, p.cid + 1 AS column_id FROM sqlite_master m JOIN pragma_table_info(m.name) p WHERE m.type IN ('table','view')"
                Case "indexes"
                    Return "SELECT name, (SELECT rowid FROM sqlite_master t WHERE t.name = i.tbl_name) AS object_id FROM sqlite_master i WHERE type = 'index'"
            End Select
        ElseIf schema = "information_schema" Then
            Select Case name
                Case "tables"
                    ' TABLE_SCHEMA is always 'dbo' here, whereas SQL Server gives each table's own
                    ' schema.
                    Return "SELECT 'dbo' AS TABLE_SCHEMA, name AS TABLE_NAME, CASE type WHEN 'table' THEN 'BASE TABLE' ELSE 'VIEW' END AS TABLE_TYPE FROM sqlite_master WHERE type IN ('table','view') AND name NOT LIKE 'sqlite%'"
                Case "columns"
                    Return "SELECT 'dbo' AS TABLE_SCHEMA, m.name AS TABLE_NAME, p.name AS COLUMN_NAME, lower(p.type) AS DATA_TYPE, p.cid + 1 AS ORDINAL_POSITION FROM sqlite_master m JOIN pragma_table_info(m.name) p WHERE m.type IN ('table','view')"
                Case "routines"
                    Return "SELECT name AS ROUTINE_NAME, CASE kind WHEN 'P' THEN 'PROCEDURE' ELSE 'FUNCTION' END AS ROUTINE_TYPE FROM __ss_modules"
            End Select
        End If
        ' Any other sys or INFORMATION_SCHEMA view, such as sys.schemas, gives Nothing, so
        ' TableRef then treats it as an ordinary table of that base name, unlike SQL Server, where
        ' the catalogue view exists.
        Return Nothing
    End Function

    Public Function InsertSql(st As InsertStatement) As String
        Dim i = st.InsertSpecification
        ' OUTPUT clauses raise an error here, as they do in UpdateSql and DeleteSql, while SQL
        ' Server returns or stores the affected rows.
        If i.OutputClause IsNot Nothing OrElse i.OutputIntoClause IsNot Nothing Then Throw Unsupported("OUTPUT clauses")
        Dim target = TargetName(i.Target)
        Dim tcols = S.ColumnsOf(target)
        Dim cols As List(Of String)
        If i.Columns.Count > 0 Then
            cols = i.Columns.Select(Function(c) c.MultiPartIdentifier.Identifiers.Last.Value).ToList
        ElseIf tcols IsNot Nothing Then
            Dim ident = S.IdentityColumn(target)
            cols = tcols.Where(Function(c) Not String.Equals(c.Name, ident, StringComparison.OrdinalIgnoreCase)).Select(Function(c) c.Name).ToList
        Else
            cols = New List(Of String)
        End If
        Dim sb As New StringBuilder(WithSql(st.WithCtesAndXmlNamespaces))
        sb.Append("INSERT INTO ").Append(Id(target))
        Dim src = i.InsertSource
        If TypeOf src Is ValuesInsertSource AndAlso CType(src, ValuesInsertSource).IsDefaultValues Then
            Return sb.Append(" DEFAULT VALUES").ToString
        End If
        If cols.Count > 0 Then sb.Append(" (").Append(String.Join(", ", cols.Select(Function(c) Id(c)))).Append(")")
        Select Case True
            Case TypeOf src Is ValuesInsertSource
                sb.Append(" VALUES ")
                Dim rows = CType(src, ValuesInsertSource).RowValues
                For r = 0 To rows.Count - 1
                    If r > 0 Then sb.Append(", ")
                    Dim vals = rows(r).ColumnValues
                    sb.Append("(")
                    For k = 0 To vals.Count - 1
                        If k > 0 Then sb.Append(", ")
                        sb.Append(ValueFor(target, If(k < cols.Count, cols(k), Nothing), vals(k)))
                    Next
                    sb.Append(")")
                Next
            Case TypeOf src Is SelectInsertSource
                sb.Append(" ").Append(Query(CType(src, SelectInsertSource).Select))
            ' INSERT ... EXEC raises an error here, though SQL Server inserts a procedure's result
            ' set.
            Case Else : Throw Unsupported("INSERT ... EXEC")
        End Select
        Return sb.ToString
    End Function

    ''' <summary>A value written into a column: dates are stored as 'yyyy-MM-dd HH:mm:ss.fff' whatever form they come in.</summary>
    Private Function ValueFor(table As String, col As String, e As ScalarExpression) As String
        ' DEFAULT in a VALUES list or an UPDATE's SET is written as NULL, so the column's declared
        ' default is not applied here, unlike SQL Server, which stores the default.
        If TypeOf e Is DefaultLiteral Then Return "NULL"
        Dim t = If(col Is Nothing, Nothing, S.ColumnType(table, col))
        If t IsNot Nothing AndAlso t.IsDate Then
            Dim et = TypeOfExpr(e)
            If et Is Nothing OrElse Not et.IsDate Then Return "ss('cast', '" & t.ToString & "', " & Expr(e) & ")"
        End If
        Return Expr(e)
    End Function

    Private Function TargetName(t As TableReference) As String
        If TypeOf t Is NamedTableReference Then Return TableName(CType(t, NamedTableReference).SchemaObject)
        If TypeOf t Is VariableTableReference Then Return CType(t, VariableTableReference).Variable.Name.ToLowerInvariant
        Throw Unsupported("this kind of target")
    End Function

    Public Function UpdateSql(st As UpdateStatement) As String
        Dim u = st.UpdateSpecification
        If u.OutputClause IsNot Nothing OrElse u.OutputIntoClause IsNot Nothing Then Throw Unsupported("OUTPUT clauses")
        Dim target = TargetName(u.Target)
        Dim sb As New StringBuilder(WithSql(st.WithCtesAndXmlNamespaces))
        Dim from As String = Nothing, extra As String = Nothing, targetAlias As String = Nothing
        If u.FromClause IsNot Nothing Then
            SplitFrom(u.FromClause, target, targetAlias, from, extra)
            If targetAlias IsNot Nothing Then
                Dim real = FindTable(u.FromClause.TableReferences, target)
                If real IsNot Nothing Then target = real
            End If
        End If
        sb.Append("UPDATE ").Append(Id(target))
        If targetAlias IsNot Nothing Then sb.Append(" AS ").Append(Id(targetAlias))
        Scopes.Add(New List(Of Source) From {New Source With {.Name = target, .[Alias] = targetAlias, .Cols = S.ColumnsOf(target)}})
        Try
            If u.FromClause IsNot Nothing Then PushScope(u.FromClause)
            sb.Append(" SET ")
            Dim first = True
            For Each c In u.SetClauses
                Dim a = TryCast(c, AssignmentSetClause)
                ' SET @v = col = expr and other forms that are not a plain column assignment raise
                ' an error here, while SQL Server accepts them.
                If a Is Nothing OrElse a.Column Is Nothing OrElse a.Variable IsNot Nothing Then Throw Unsupported("this SET clause")
                If Not first Then sb.Append(", ")
                first = False
                Dim col = a.Column.MultiPartIdentifier.Identifiers.Last.Value
                Dim v = ValueFor(target, col, a.NewValue)
                If a.AssignmentKind <> AssignmentKind.Equals Then
                    Dim op = Choose(CInt(a.AssignmentKind), "+", "-", "*", "/", "%", "&", "|", "^")
                    v = If(op = "+", AddSql(Id(col), S.ColumnType(target, col), v, TypeOfExpr(a.NewValue)), Id(col) & " " & op & " (" & v & ")")
                End If
                sb.Append(Id(col)).Append(" = ").Append(v)
            Next
            If from IsNot Nothing Then sb.Append(" FROM ").Append(from)
            Dim where = If(u.WhereClause Is Nothing, Nothing, Pred(u.WhereClause.SearchCondition))
            If extra IsNot Nothing Then where = If(where Is Nothing, extra, "(" & extra & ") AND (" & where & ")")
            If where IsNot Nothing Then sb.Append(" WHERE ").Append(where)
        Finally
            Scopes.RemoveAt(Scopes.Count - 1)
            If u.FromClause IsNot Nothing Then Scopes.RemoveAt(Scopes.Count - 1)
        End Try
        Return sb.ToString
    End Function

    ''' <summary>
    ''' T-SQL's "UPDATE a ... FROM T a JOIN U b ON c": SQLite wants the target out of FROM, so the target's
    ''' table is taken out of an inner-join chain and its join condition moves to WHERE.
    ''' </summary>
    Private Sub SplitFrom(fc As FromClause, target As String, ByRef targetAlias As String, ByRef from As String, ByRef extra As String)
        Dim tables As New List(Of TableReference), conds As New List(Of BooleanExpression)
        Dim flat = True
        For Each t In fc.TableReferences
            flat = flat AndAlso Flatten(t, tables, conds)
        Next
        Dim hit = tables.FindIndex(Function(t)
                                       Dim n = TryCast(t, NamedTableReference)
                                       Return n IsNot Nothing AndAlso (String.Equals(If(n.Alias?.Value, ""), target, StringComparison.OrdinalIgnoreCase) OrElse
                                                                       String.Equals(TableName(n.SchemaObject), target, StringComparison.OrdinalIgnoreCase))
                                   End Function)
        If Not flat OrElse hit < 0 Then
            from = String.Join(", ", fc.TableReferences.Select(Function(t) TableRef(t)))
            Return
        End If
        Dim tn = CType(tables(hit), NamedTableReference)
        targetAlias = If(tn.Alias?.Value, Nothing)
        tables.RemoveAt(hit)
        PushScope(fc)
        Try
            If tables.Count > 0 Then from = String.Join(", ", tables.Select(Function(t) TableRef(t)))
            If conds.Count > 0 Then extra = String.Join(" AND ", conds.Select(Function(c) "(" & Pred(c) & ")"))
        Finally
            Scopes.RemoveAt(Scopes.Count - 1)
        End Try
    End Sub

    Private Function Flatten(t As TableReference, tables As List(Of TableReference), conds As List(Of BooleanExpression)) As Boolean
        Dim j = TryCast(t, QualifiedJoin)
        If j IsNot Nothing Then
            If j.QualifiedJoinType <> QualifiedJoinType.Inner Then Return False
            conds.Add(j.SearchCondition)
            Return Flatten(j.FirstTableReference, tables, conds) And Flatten(j.SecondTableReference, tables, conds)
        End If
        Dim u = TryCast(t, UnqualifiedJoin)
        If u IsNot Nothing Then
            If u.UnqualifiedJoinType <> UnqualifiedJoinType.CrossJoin Then Return False
            Return Flatten(u.FirstTableReference, tables, conds) And Flatten(u.SecondTableReference, tables, conds)
        End If
        If TypeOf t Is JoinParenthesisTableReference Then Return Flatten(CType(t, JoinParenthesisTableReference).Join, tables, conds)
        tables.Add(t)
        Return True
    End Function

    Private Function FindTable(refs As IList(Of TableReference), aliasOrName As String) As String
        Dim tables As New List(Of TableReference), conds As New List(Of BooleanExpression)
        For Each t In refs : Flatten(t, tables, conds) : Next
        For Each t In tables.OfType(Of NamedTableReference)
            If String.Equals(If(t.Alias?.Value, ""), aliasOrName, StringComparison.OrdinalIgnoreCase) Then Return TableName(t.SchemaObject)
        Next
        Return Nothing
    End Function

    Public Function DeleteSql(st As DeleteStatement) As String
        Dim d = st.DeleteSpecification
        If d.OutputClause IsNot Nothing OrElse d.OutputIntoClause IsNot Nothing Then Throw Unsupported("OUTPUT clauses")
        Dim target = TargetName(d.Target)
        Dim sb As New StringBuilder(WithSql(st.WithCtesAndXmlNamespaces))
        If d.FromClause IsNot Nothing Then
            Dim real = FindTable(d.FromClause.TableReferences, target)
            Dim tAlias = target
            If real IsNot Nothing Then target = real
            PushScope(d.FromClause)
            Try
                sb.Append("DELETE FROM ").Append(Id(target)).Append(" WHERE rowid IN (SELECT ").Append(Id(tAlias)).Append(".rowid FROM ")
                sb.Append(String.Join(", ", d.FromClause.TableReferences.Select(Function(t) TableRef(t))))
                If d.WhereClause IsNot Nothing Then sb.Append(" WHERE ").Append(Pred(d.WhereClause.SearchCondition))
                sb.Append(")")
            Finally
                Scopes.RemoveAt(Scopes.Count - 1)
            End Try
            Return sb.ToString
        End If
        Scopes.Add(New List(Of Source) From {New Source With {.Name = target, .Cols = S.ColumnsOf(target)}})
        Try
            sb.Append("DELETE FROM ").Append(Id(target))
            If d.WhereClause IsNot Nothing Then sb.Append(" WHERE ").Append(Pred(d.WhereClause.SearchCondition))
        Finally
            Scopes.RemoveAt(Scopes.Count - 1)
        End Try
        Return sb.ToString
    End Function
#End Region

#Region "DDL"
    ''' <summary>CREATE TABLE: each column keeps its SQL Server type as its SQLite declaration; an identity column becomes INTEGER PRIMARY KEY AUTOINCREMENT.</summary>
    Public Function CreateTableSql(name As String, def As TableDefinition, ByRef identitySeed As Long) As String
        Dim temp = name.StartsWith("#") OrElse name.StartsWith("@")
        Dim identity = def.ColumnDefinitions.FirstOrDefault(Function(c) c.IdentityOptions IsNot Nothing)
        Dim parts As New List(Of String)
        identitySeed = 1
        If identity IsNot Nothing AndAlso identity.IdentityOptions.IdentitySeed IsNot Nothing Then
            identitySeed = CLng(S.Evaluate(identity.IdentityOptions.IdentitySeed, F))
        End If
        For Each c In def.ColumnDefinitions
            parts.Add(ColumnSql(c, identity))
        Next
        ' Only UNIQUE, PRIMARY KEY and CHECK table constraints are carried over; FOREIGN KEY
        ' constraints are dropped without error, so references go unenforced here, unlike SQL
        ' Server.
        For Each k In def.TableConstraints
            Dim u = TryCast(k, UniqueConstraintDefinition)
            If u IsNot Nothing Then
                Dim cols = u.Columns.Select(Function(x) x.Column.MultiPartIdentifier.Identifiers.Last.Value).ToList
                If identity IsNot Nothing AndAlso u.IsPrimaryKey AndAlso cols.Count = 1 AndAlso String.Equals(cols(0), identity.ColumnIdentifier.Value, StringComparison.OrdinalIgnoreCase) Then Continue For
                ' With an identity column present, a primary key on other columns becomes UNIQUE,
                ' since the identity column holds SQLite's primary key; SQL Server keeps the
                ' declared key as the primary key.
                Dim kw = If(u.IsPrimaryKey AndAlso identity Is Nothing, "PRIMARY KEY", "UNIQUE")
                parts.Add(If(u.ConstraintIdentifier IsNot Nothing, "CONSTRAINT " & Id(u.ConstraintIdentifier.Value) & " ", "") & kw & " (" & String.Join(", ", cols.Select(Function(x) Id(x))) & ")")
            ElseIf TypeOf k Is CheckConstraintDefinition Then
                parts.Add("CHECK (" & Pred(CType(k, CheckConstraintDefinition).CheckCondition) & ")")
            End If
        Next
        Return "CREATE " & If(temp, "TEMP ", "") & "TABLE " & Id(name) & " (" & String.Join(", ", parts) & ")"
    End Function

    Public Function ColumnSql(c As ColumnDefinition, identity As ColumnDefinition) As String
        Dim sb As New StringBuilder(Id(c.ColumnIdentifier.Value))
        If c.ComputedColumnExpression IsNot Nothing Then
            Return sb.Append(" GENERATED ALWAYS AS (").Append(Expr(c.ComputedColumnExpression)).Append(") VIRTUAL").ToString
        End If
        Dim t = TypeOfRef(c.DataType)
        If c Is identity Then
            ' The identity column becomes INTEGER whatever its declared type, such as bigint or
            ' decimal(10,0), and this method reads only the seed, not the IDENTITY increment.
            Return sb.Append(" INTEGER PRIMARY KEY AUTOINCREMENT").ToString
        End If
        sb.Append(" ").Append(t.ToString)
        If t.IsString Then sb.Append(" COLLATE NOCASE")
        ' Column-level REFERENCES constraints fall through this Select and are dropped, so they
        ' are not enforced here as they are in SQL Server.
        For Each k In c.Constraints
            Select Case True
                Case TypeOf k Is NullableConstraintDefinition
                    If Not CType(k, NullableConstraintDefinition).Nullable Then sb.Append(" NOT NULL")
                Case TypeOf k Is UniqueConstraintDefinition
                    Dim u = CType(k, UniqueConstraintDefinition)
                    If u.ConstraintIdentifier IsNot Nothing Then sb.Append(" CONSTRAINT ").Append(Id(u.ConstraintIdentifier.Value))
                    sb.Append(If(u.IsPrimaryKey AndAlso identity Is Nothing, " PRIMARY KEY", " UNIQUE"))
                Case TypeOf k Is CheckConstraintDefinition
                    sb.Append(" CHECK (").Append(Pred(CType(k, CheckConstraintDefinition).CheckCondition)).Append(")")
            End Select
        Next
        If c.DefaultConstraint IsNot Nothing Then sb.Append(" DEFAULT (").Append(Expr(c.DefaultConstraint.Expression)).Append(")")
        Return sb.ToString
    End Function

    ''' <summary>The SQL Server type that a T-SQL type reference names.</summary>
    Public Shared Function TypeOfRef(d As DataTypeReference, Optional inCast As Boolean = False) As SqlType
        Dim sd = TryCast(d, SqlDataTypeReference)
        Dim name As String
        Dim args As New List(Of String)
        If sd IsNot Nothing Then
            name = sd.SqlDataTypeOption.ToString.ToLowerInvariant
            For Each p In sd.Parameters
                args.Add(If(TypeOf p Is MaxLiteral, "max", p.Value))
            Next
        Else
            name = d.Name.BaseIdentifier.Value.ToLowerInvariant
        End If
        Dim t = SqlType.Parse(name & If(args.Count > 0, "(" & String.Join(",", args) & ")", ""))
        If t Is Nothing Then Throw New SqlError(2715, "Column, parameter, or variable: Cannot find data type " & name & ".")
        If args.Count = 0 AndAlso (t.Name = "char" OrElse t.Name = "nchar" OrElse t.Name = "varchar" OrElse t.Name = "nvarchar" OrElse t.Name = "binary" OrElse t.Name = "varbinary") Then
            t = New SqlType(t.Name, If(inCast, 30, 1))
        End If
        Return t
    End Function
#End Region

#Region "Expressions"
    Public Function Expr(e As ScalarExpression) As String
        Select Case True
            Case TypeOf e Is ColumnReferenceExpression
                Dim c = CType(e, ColumnReferenceExpression)
                If c.ColumnType = ColumnType.Wildcard Then Return "*"
                If c.MultiPartIdentifier Is Nothing Then Throw Unsupported(c.ColumnType.ToString)
                Dim ids = c.MultiPartIdentifier.Identifiers
                If ids.Count = 1 Then Return Id(ids(0).Value)
                Return Id(ids(ids.Count - 2).Value) & "." & Id(ids(ids.Count - 1).Value)
            Case TypeOf e Is IntegerLiteral, TypeOf e Is NumericLiteral, TypeOf e Is RealLiteral
                Return CType(e, Literal).Value
            Case TypeOf e Is MoneyLiteral : Return CType(e, Literal).Value.TrimStart("$"c)
            Case TypeOf e Is StringLiteral : Return Quote(CType(e, StringLiteral).Value)
            Case TypeOf e Is NullLiteral : Return "NULL"
            Case TypeOf e Is DefaultLiteral : Return "NULL"
            Case TypeOf e Is BinaryLiteral
                Dim v = CType(e, BinaryLiteral).Value
                Return "X'" & If(v.StartsWith("0x", StringComparison.OrdinalIgnoreCase), v.Substring(2), v) & "'"
            Case TypeOf e Is VariableReference
                Dim n = CType(e, VariableReference).Name.ToLowerInvariant
                Params.Add(n)
                If Not Spelled.ContainsKey(n) Then Spelled(n) = CType(e, VariableReference).Name
                Return n
            Case TypeOf e Is GlobalVariableExpression
                Dim n = CType(e, GlobalVariableExpression).Name.ToLowerInvariant
                ' @@DATEFIRST is always 7 here; in SQL Server it follows SET DATEFIRST and the
                ' session language.
                If n = "@@datefirst" Then Return "7"
                n = "@__" & n.Substring(2)
                Params.Add(n)
                Return n
            Case TypeOf e Is ParenthesisExpression : Return "(" & Expr(CType(e, ParenthesisExpression).Expression) & ")"
            Case TypeOf e Is UnaryExpression
                Dim u = CType(e, UnaryExpression)
                Return Choose(CInt(u.UnaryExpressionType) + 1, "+", "-", "~") & Expr(u.Expression)
            Case TypeOf e Is BinaryExpression : Return BinarySql(CType(e, BinaryExpression))
            Case TypeOf e Is FunctionCall : Return FunctionSql(CType(e, FunctionCall))
            Case TypeOf e Is LeftFunctionCall
                Dim p = CType(e, LeftFunctionCall).Parameters
                Return "substr(" & Expr(p(0)) & ", 1, " & Expr(p(1)) & ")"
            Case TypeOf e Is CastCall
                Dim c = CType(e, CastCall)
                Return "ss('cast', '" & TypeOfRef(c.DataType, True).ToString & "', " & Expr(c.Parameter) & ")"
            Case TypeOf e Is TryCastCall
                Dim c = CType(e, TryCastCall)
                Return "ss('trycast', '" & TypeOfRef(c.DataType, True).ToString & "', " & Expr(c.Parameter) & ")"
            Case TypeOf e Is ConvertCall
                Dim c = CType(e, ConvertCall)
                Return "ss('cast', '" & TypeOfRef(c.DataType, True).ToString & "', " & Expr(c.Parameter) & If(c.Style IsNot Nothing, ", " & Expr(c.Style), "") & ")"
            Case TypeOf e Is TryConvertCall
                Dim c = CType(e, TryConvertCall)
                Return "ss('trycast', '" & TypeOfRef(c.DataType, True).ToString & "', " & Expr(c.Parameter) & If(c.Style IsNot Nothing, ", " & Expr(c.Style), "") & ")"
            Case TypeOf e Is SearchedCaseExpression
                Dim c = CType(e, SearchedCaseExpression)
                Dim sb As New StringBuilder("CASE")
                For Each w In c.WhenClauses
                    sb.Append(" WHEN ").Append(Pred(w.WhenExpression)).Append(" THEN ").Append(Expr(w.ThenExpression))
                Next
                If c.ElseExpression IsNot Nothing Then sb.Append(" ELSE ").Append(Expr(c.ElseExpression))
                Return sb.Append(" END").ToString
            Case TypeOf e Is SimpleCaseExpression
                Dim c = CType(e, SimpleCaseExpression)
                Dim sb As New StringBuilder("CASE ")
                sb.Append(Expr(c.InputExpression))
                For Each w In c.WhenClauses
                    sb.Append(" WHEN ").Append(Expr(w.WhenExpression)).Append(" THEN ").Append(Expr(w.ThenExpression))
                Next
                If c.ElseExpression IsNot Nothing Then sb.Append(" ELSE ").Append(Expr(c.ElseExpression))
                Return sb.Append(" END").ToString
            Case TypeOf e Is IIfCall
                Dim c = CType(e, IIfCall)
                Return "CASE WHEN " & Pred(c.Predicate) & " THEN " & Expr(c.ThenExpression) & " ELSE " & Expr(c.ElseExpression) & " END"
            Case TypeOf e Is CoalesceExpression
                Dim c = CType(e, CoalesceExpression)
                If c.Expressions.Count = 1 Then Return Expr(c.Expressions(0))
                Return "coalesce(" & String.Join(", ", c.Expressions.Select(Function(x) Expr(x))) & ")"
            Case TypeOf e Is NullIfExpression
                Dim c = CType(e, NullIfExpression)
                Return "nullif(" & Expr(c.FirstExpression) & ", " & Expr(c.SecondExpression) & ")"
            Case TypeOf e Is ScalarSubquery
                Return "(" & Query(CType(e, ScalarSubquery).QueryExpression) & ")"
            Case TypeOf e Is ParameterlessCall
                Select Case CType(e, ParameterlessCall).ParameterlessCallType
                    Case ParameterlessCallType.CurrentTimestamp : Return "strftime('%Y-%m-%d %H:%M:%f', 'now', 'localtime')"
                    ' Every other parameterless call (CURRENT_USER, SESSION_USER, SYSTEM_USER,
                    ' USER) yields 'dbo' here, while SQL Server returns the actual user or login
                    ' name.
                    Case Else : Return "'dbo'"
                End Select
        End Select
        Throw Unsupported(e.GetType.Name)
    End Function

    Private Function BinarySql(b As BinaryExpression) As String
        Dim l = Expr(b.FirstExpression), r = Expr(b.SecondExpression)
        Select Case b.BinaryExpressionType
            Case BinaryExpressionType.Add : Return AddSql(l, TypeOfExpr(b.FirstExpression), r, TypeOfExpr(b.SecondExpression))
            Case BinaryExpressionType.Subtract
                Dim lt = TypeOfExpr(b.FirstExpression)
                If lt IsNot Nothing AndAlso lt.IsDate Then Return "ss('sub', " & l & ", " & r & ")"
                Return "(" & l & " - " & r & ")"
            Case BinaryExpressionType.Multiply : Return "(" & l & " * " & r & ")"
            Case BinaryExpressionType.Divide
                Dim t = TypeOfExpr(b)
                Return "ss('div', " & l & ", " & r & If(t Is Nothing, "", If(t.IsInteger, ", 0", ", 1")) & ")"
            Case BinaryExpressionType.Modulo : Return "(" & l & " % " & r & ")"
            Case BinaryExpressionType.BitwiseAnd : Return "(" & l & " & " & r & ")"
            Case BinaryExpressionType.BitwiseOr : Return "(" & l & " | " & r & ")"
            Case BinaryExpressionType.BitwiseXor : Return "((" & l & " | " & r & ") - (" & l & " & " & r & "))"
        End Select
        Throw Unsupported(b.BinaryExpressionType.ToString)
    End Function

    ''' <summary>"+" adds numbers and joins strings: the higher type of the two decides, as in SQL Server; unknown types decide at run time.</summary>
    Private Function AddSql(l As String, lt As SqlType, r As String, rt As SqlType) As String
        If lt IsNot Nothing AndAlso rt IsNot Nothing Then
            Dim t = SqlType.Higher(lt, rt)
            If t.IsString Then Return "(" & l & " || " & r & ")"
            If t.IsNumber Then Return "(" & l & " + " & r & ")"
        End If
        Return "ss('add', " & l & ", " & r & ")"
    End Function

    ''' <summary>
    ''' There are no entries for microsecond, nanosecond, iso_week or tzoffset, which SQL Server
    ''' accepts, so those names raise error 155 here.
    ''' </summary>
    Private Shared ReadOnly DateParts As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {
        {"year", "year"}, {"yy", "year"}, {"yyyy", "year"}, {"quarter", "quarter"}, {"qq", "quarter"}, {"q", "quarter"},
        {"month", "month"}, {"mm", "month"}, {"m", "month"}, {"dayofyear", "dayofyear"}, {"dy", "dayofyear"}, {"y", "dayofyear"},
        {"day", "day"}, {"dd", "day"}, {"d", "day"}, {"week", "week"}, {"wk", "week"}, {"ww", "week"}, {"weekday", "weekday"},
        {"dw", "weekday"}, {"w", "weekday"}, {"hour", "hour"}, {"hh", "hour"}, {"minute", "minute"}, {"mi", "minute"}, {"n", "minute"},
        {"second", "second"}, {"ss", "second"}, {"s", "second"}, {"millisecond", "millisecond"}, {"ms", "millisecond"}}

    ''' <summary>The date part named as DATEADD's first argument, which ScriptDom reads as a column name.</summary>
    Private Function DatePart(e As ScalarExpression) As String
        Dim c = TryCast(e, ColumnReferenceExpression)
        Dim n = If(c IsNot Nothing, c.MultiPartIdentifier.Identifiers.Last.Value, If(TypeOf e Is Literal, CType(e, Literal).Value, ""))
        If Not DateParts.ContainsKey(n) Then Throw New SqlError(155, "'" & n & "' is not a recognized datepart option.", 15)
        Return Quote(DateParts(n))
    End Function

    ''' <summary>
    ''' isnull maps to SQLite's ifnull, which returns the replacement unchanged, whereas SQL
    ''' Server's ISNULL converts it to the first argument's type: ISNULL on a NULL varchar(2) column
    ''' with 'abcd' gives 'ab' there but 'abcd' here.
    ''' </summary>
    Private Shared ReadOnly Native As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {
        {"upper", "upper"}, {"lower", "lower"}, {"ltrim", "ltrim"}, {"rtrim", "rtrim"}, {"trim", "trim"},
        {"substring", "substr"}, {"abs", "abs"}, {"isnull", "ifnull"}, {"count", "count"}, {"count_big", "count"}, {"sum", "sum"},
        {"min", "min"}, {"max", "max"}, {"row_number", "row_number"}, {"rank", "rank"}, {"dense_rank", "dense_rank"},
        {"ntile", "ntile"}, {"lag", "lag"}, {"lead", "lead"}, {"first_value", "first_value"}, {"last_value", "last_value"},
        {"string_agg", "group_concat"}, {"unicode", "unicode"}}

    Private Function FunctionSql(fc As FunctionCall) As String
        Dim name = fc.FunctionName.Value.ToLowerInvariant
        Dim ps = fc.Parameters
        Dim args = Function(from As Integer) String.Join(", ", ps.Skip(from).Select(Function(p) Expr(p)))
        Dim sql As String
        If fc.CallTarget IsNot Nothing OrElse S.IsFunction(name) Then
            If Not S.IsFunction(name) Then Throw New SqlError(4121, "Cannot find either column ""dbo"" or the user-defined function or aggregate ""dbo." & fc.FunctionName.Value & """, or the name is ambiguous.")
            sql = "ss('udf', " & Quote(name) & If(ps.Count > 0, ", " & args(0), "") & ")"
        ElseIf Native.ContainsKey(name) Then
            sql = Native(name) & "(" & If(fc.UniqueRowFilter = UniqueRowFilter.Distinct, "DISTINCT ", "") & args(0) & ")"
            If name = "avg" Then sql = "avg(" & args(0) & ")"
        Else
            Select Case name
                Case "avg" : sql = "avg(" & If(fc.UniqueRowFilter = UniqueRowFilter.Distinct, "DISTINCT ", "") & args(0) & ")"
                Case "len" : sql = "length(rtrim(" & args(0) & "))"
                Case "getdate", "sysdatetime", "current_timestamp" : sql = "strftime('%Y-%m-%d %H:%M:%f', 'now', 'localtime')"
                Case "getutcdate", "sysutcdatetime" : sql = "strftime('%Y-%m-%d %H:%M:%f', 'now')"
                Case "scope_identity"
                    Params.Add("@__identity") : sql = "@__identity"
                Case "datediff"
                    sql = "ss(" & Quote(name) & ", " & DatePart(ps(0)) & ", " & args(1) & ")"
                Case "contains" : Throw Unsupported(name & " here")
                Case Else
                    If Not Functions.Known(name) Then Throw New SqlError(195, "'" & fc.FunctionName.Value & "' is not a recognized built-in function name.", 15)
                    sql = "ss(" & Quote(name) & If(ps.Count > 0, ", " & args(0), "") & ")"
            End Select
        End If
        ' Only PARTITION BY and ORDER BY are carried over; a ROWS or RANGE frame is dropped, so
        ' SQLite's default frame applies here, unlike SQL Server, which honors the stated frame.
        If fc.OverClause IsNot Nothing Then
            Dim o = fc.OverClause
            Dim parts As New List(Of String)
            If o.Partitions.Count > 0 Then parts.Add("PARTITION BY " & String.Join(", ", o.Partitions.Select(Function(p) Expr(p))))
            If o.OrderByClause IsNot Nothing Then parts.Add(OrderBy(o.OrderByClause).Trim)
            sql &= " OVER (" & String.Join(" ", parts) & ")"
        End If
        Return sql
    End Function
#End Region

#Region "Predicates"
    Public Function Pred(b As BooleanExpression) As String
        Select Case True
            Case TypeOf b Is BooleanComparisonExpression
                Dim c = CType(b, BooleanComparisonExpression)
                Dim op As String
                Select Case c.ComparisonType
                    Case BooleanComparisonType.Equals : op = "="
                    Case BooleanComparisonType.GreaterThan : op = ">"
                    Case BooleanComparisonType.LessThan : op = "<"
                    Case BooleanComparisonType.GreaterThanOrEqualTo, BooleanComparisonType.NotLessThan : op = ">="
                    Case BooleanComparisonType.LessThanOrEqualTo, BooleanComparisonType.NotGreaterThan : op = "<="
                    Case BooleanComparisonType.NotEqualToBrackets, BooleanComparisonType.NotEqualToExclamation : op = "<>"
                    Case Else : Throw Unsupported(c.ComparisonType.ToString)
                End Select
                ' Strings compare as SQLite compares them, so 'a' = 'a ' is false here, while SQL
                ' Server pads with trailing spaces and finds the two equal.
                Return Compared(c.FirstExpression, c.SecondExpression) & " " & op & " " & Compared(c.SecondExpression, c.FirstExpression)
            Case TypeOf b Is BooleanBinaryExpression
                Dim c = CType(b, BooleanBinaryExpression)
                Return Pred(c.FirstExpression) & If(c.BinaryExpressionType = BooleanBinaryExpressionType.And, " AND ", " OR ") & Pred(c.SecondExpression)
            Case TypeOf b Is BooleanNotExpression : Return "NOT (" & Pred(CType(b, BooleanNotExpression).Expression) & ")"
            Case TypeOf b Is BooleanParenthesisExpression : Return "(" & Pred(CType(b, BooleanParenthesisExpression).Expression) & ")"
            Case TypeOf b Is BooleanIsNullExpression
                Dim c = CType(b, BooleanIsNullExpression)
                Return Expr(c.Expression) & If(c.IsNot, " IS NOT NULL", " IS NULL")
            Case TypeOf b Is LikePredicate
                Dim c = CType(b, LikePredicate)
                ' SQLite's LIKE treats [ and ] as plain characters, so '[a-c]%' or '[^0-9]%'
                ' matches only literal brackets here, while SQL Server reads them as character
                ' classes.
                Dim s = Expr(c.FirstExpression) & If(c.NotDefined, " NOT LIKE ", " LIKE ") & Expr(c.SecondExpression)
                If c.EscapeExpression IsNot Nothing Then s &= " ESCAPE " & Expr(c.EscapeExpression)
                Return s
            Case TypeOf b Is InPredicate
                Dim c = CType(b, InPredicate)
                Dim inner = If(c.Subquery IsNot Nothing, Query(c.Subquery.QueryExpression), String.Join(", ", c.Values.Select(Function(v) Compared(v, c.Expression))))
                Return Expr(c.Expression) & If(c.NotDefined, " NOT IN (", " IN (") & inner & ")"
            Case TypeOf b Is BooleanTernaryExpression
                Dim c = CType(b, BooleanTernaryExpression)
                Return Compared(c.FirstExpression, c.SecondExpression) & If(c.TernaryExpressionType = BooleanTernaryExpressionType.NotBetween, " NOT BETWEEN ", " BETWEEN ") &
                       Compared(c.SecondExpression, c.FirstExpression) & " AND " & Compared(c.ThirdExpression, c.FirstExpression)
            Case TypeOf b Is ExistsPredicate : Return "EXISTS (" & Query(CType(b, ExistsPredicate).Subquery.QueryExpression) & ")"
            Case TypeOf b Is FullTextPredicate
                Dim c = CType(b, FullTextPredicate)
                ' FREETEXT raises an error here, though SQL Server supports it.
                If c.FullTextFunctionType = FullTextFunctionType.FreeText Then Throw Unsupported("FREETEXT")
                Dim v = Expr(c.Value)
                Return "(" & String.Join(" OR ", c.Columns.Select(Function(col) "ss('contains', " & Expr(col) & ", " & v & ")")) & ")"
            Case TypeOf b Is SubqueryComparisonPredicate
                Dim c = CType(b, SubqueryComparisonPredicate)
                Dim op = Pred(New BooleanComparisonExpression With {.ComparisonType = c.ComparisonType, .FirstExpression = New IntegerLiteral With {.Value = "0"}, .SecondExpression = New IntegerLiteral With {.Value = "0"}}).Split(" "c)(1)
                Dim agg = If(c.SubqueryComparisonPredicateType = SubqueryComparisonPredicateType.All, "NOT EXISTS", "EXISTS")
                Dim x = Expr(c.Expression)
                Dim cond = If(agg = "NOT EXISTS", "NOT (" & x & " " & op & " __v)", x & " " & op & " __v")
                ' ALL becomes NOT EXISTS over the rows where NOT (x op v) holds; NOT of a NULL
                ' comparison is NULL, so x = 5 with > ALL over (1, NULL) is true here but unknown
                ' in SQL Server.
                Return agg & " (WITH __q(__v) AS (" & Query(c.Subquery.QueryExpression) & ") SELECT 1 FROM __q WHERE " & cond & ")"
        End Select
        Throw Unsupported(b.GetType.Name)
    End Function

    ''' <summary>A side of a comparison: a string literal compared with a date becomes the stored date text.</summary>
    Private Function Compared(e As ScalarExpression, other As ScalarExpression) As String
        Dim lit = TryCast(e, StringLiteral)
        If lit IsNot Nothing Then
            Dim t = TypeOfExpr(other)
            If t IsNot Nothing AndAlso t.IsDate Then
                Try
                    Return Quote(ToDate(lit.Value).ToString(DateFormat, Inv))
                Catch ex As SqlError
                End Try
            End If
        End If
        Return Expr(e)
    End Function
#End Region

#Region "Types"
    Private Sub PushScope(fc As FromClause)
        Dim list As New List(Of Source)
        If fc IsNot Nothing Then
            For Each t In fc.TableReferences : AddSources(t, list) : Next
        End If
        Scopes.Add(list)
    End Sub

    Private Sub AddSources(t As TableReference, list As List(Of Source))
        Select Case True
            Case TypeOf t Is NamedTableReference
                Dim n = CType(t, NamedTableReference)
                Dim name = TableName(n.SchemaObject)
                Dim cols As List(Of ResultColumn) = Nothing
                If Not Ctes.TryGetValue(name, cols) Then cols = S.ColumnsOf(name)
                list.Add(New Source With {.Name = name, .[Alias] = n.Alias?.Value, .Cols = cols})
            Case TypeOf t Is VariableTableReference
                Dim v = CType(t, VariableTableReference)
                list.Add(New Source With {.Name = v.Variable.Name, .[Alias] = v.Alias?.Value, .Cols = S.ColumnsOf(v.Variable.Name.ToLowerInvariant)})
            Case TypeOf t Is QueryDerivedTable
                Dim d = CType(t, QueryDerivedTable)
                Dim cols = Columns(d.QueryExpression)
                If cols IsNot Nothing AndAlso d.Columns.Count = cols.Count Then
                    For k = 0 To cols.Count - 1 : cols(k) = New ResultColumn(d.Columns(k).Value, cols(k).Type) : Next
                End If
                list.Add(New Source With {.Name = d.Alias.Value, .[Alias] = d.Alias.Value, .Cols = cols})
            Case TypeOf t Is JoinTableReference
                AddSources(CType(t, JoinTableReference).FirstTableReference, list)
                AddSources(CType(t, JoinTableReference).SecondTableReference, list)
            Case TypeOf t Is JoinParenthesisTableReference
                AddSources(CType(t, JoinParenthesisTableReference).Join, list)
            Case TypeOf t Is InlineDerivedTable
                Dim d = CType(t, InlineDerivedTable)
                Dim cols = d.Columns.Select(Function(c, k) New ResultColumn(c.Value, TypeOfExpr(d.RowValues(0).ColumnValues(k)))).ToList
                list.Add(New Source With {.Name = d.Alias.Value, .[Alias] = d.Alias.Value, .Cols = cols})
        End Select
    End Sub

    ''' <summary>The result columns of a query (names and SQL Server types), or Nothing where they can't be told.</summary>
    Public Function Columns(q As QueryExpression) As List(Of ResultColumn)
        Select Case True
            Case TypeOf q Is QueryParenthesisExpression : Return Columns(CType(q, QueryParenthesisExpression).QueryExpression)
            Case TypeOf q Is BinaryQueryExpression
                Dim b = CType(q, BinaryQueryExpression)
                Dim a = Columns(b.FirstQueryExpression), c = Columns(b.SecondQueryExpression)
                If a Is Nothing Then Return Nothing
                If c IsNot Nothing AndAlso c.Count = a.Count Then
                    For k = 0 To a.Count - 1 : a(k) = New ResultColumn(a(k).Name, SqlType.Higher(a(k).Type, c(k).Type)) : Next
                End If
                Return a
        End Select
        Dim s = TryCast(q, QuerySpecification)
        If s Is Nothing Then Return Nothing
        PushScope(s.FromClause)
        Try
            Dim list As New List(Of ResultColumn)
            For Each el In s.SelectElements
                Select Case True
                    Case TypeOf el Is SelectStarExpression
                        Dim st = CType(el, SelectStarExpression)
                        For Each src In Scopes.Last
                            If st.Qualifier IsNot Nothing AndAlso Not Matches(src, st.Qualifier.Identifiers.Last.Value) Then Continue For
                            If src.Cols Is Nothing Then Return Nothing
                            list.AddRange(src.Cols)
                        Next
                    Case TypeOf el Is SelectScalarExpression
                        Dim sc = CType(el, SelectScalarExpression)
                        Dim name = ""
                        If sc.ColumnName IsNot Nothing Then
                            name = sc.ColumnName.Value
                        ElseIf TypeOf sc.Expression Is ColumnReferenceExpression AndAlso CType(sc.Expression, ColumnReferenceExpression).MultiPartIdentifier IsNot Nothing Then
                            name = CType(sc.Expression, ColumnReferenceExpression).MultiPartIdentifier.Identifiers.Last.Value
                        End If
                        list.Add(New ResultColumn(name, TypeOfExpr(sc.Expression)))
                    Case Else : Return Nothing
                End Select
            Next
            Return list
        Catch ex As SqlError
            Return Nothing
        Finally
            Scopes.RemoveAt(Scopes.Count - 1)
        End Try
    End Function

    Private Shared Function Matches(src As Source, name As String) As Boolean
        Return String.Equals(If(src.[Alias], src.Name), name, StringComparison.OrdinalIgnoreCase) OrElse
               (src.[Alias] Is Nothing AndAlso String.Equals(src.Name, name, StringComparison.OrdinalIgnoreCase))
    End Function

    Private Function ColumnRefType(c As ColumnReferenceExpression) As SqlType
        If c.MultiPartIdentifier Is Nothing Then Return Nothing
        Dim ids = c.MultiPartIdentifier.Identifiers
        Dim col = ids.Last.Value
        Dim qual = If(ids.Count > 1, ids(ids.Count - 2).Value, Nothing)
        For k = Scopes.Count - 1 To 0 Step -1
            For Each src In Scopes(k)
                If qual IsNot Nothing AndAlso Not Matches(src, qual) Then Continue For
                If src.Cols Is Nothing Then Continue For
                Dim hit = src.Cols.FirstOrDefault(Function(x) String.Equals(x.Name, col, StringComparison.OrdinalIgnoreCase))
                If hit IsNot Nothing Then Return hit.Type
            Next
        Next
        Return Nothing
    End Function

    ''' <summary>The SQL Server type of an expression, or Nothing when it can't be told before running.</summary>
    Public Function TypeOfExpr(e As ScalarExpression) As SqlType
        Select Case True
            Case e Is Nothing : Return Nothing
            Case TypeOf e Is ColumnReferenceExpression : Return ColumnRefType(CType(e, ColumnReferenceExpression))
            Case TypeOf e Is IntegerLiteral
                Dim l As Long
                ' An integer literal outside int range is typed numeric(19,0) whatever its digits,
                ' while SQL Server sizes it to the digit count, making 3000000000 numeric(10,0)
                ' there.
                Return If(Long.TryParse(CType(e, Literal).Value, l) AndAlso (l > Integer.MaxValue OrElse l < Integer.MinValue), New SqlType("numeric", 0, 19, 0), SqlType.Int)
            Case TypeOf e Is NumericLiteral
                Dim v = CType(e, Literal).Value
                Dim sc = If(v.Contains("."), v.Length - v.IndexOf("."c) - 1, 0)
                Return New SqlType("numeric", 0, Math.Max(v.Replace(".", "").TrimStart("-"c).Length, 1), sc)
            Case TypeOf e Is RealLiteral : Return SqlType.Float
            Case TypeOf e Is MoneyLiteral : Return New SqlType("money")
            Case TypeOf e Is StringLiteral
                Dim s = CType(e, StringLiteral)
                Return New SqlType(If(s.IsNational, "nvarchar", "varchar"), Math.Max(1, s.Value.Length))
            ' Binary literals are typed varbinary(max) here, while SQL Server gives varbinary of
            ' the literal's byte length, so 0x1234 is varbinary(2) there.
            Case TypeOf e Is BinaryLiteral : Return SqlType.VarBinaryMax
            Case TypeOf e Is VariableReference
                Dim v As Variable = Nothing
                If F IsNot Nothing AndAlso F.Vars.TryGetValue(CType(e, VariableReference).Name, v) Then Return v.Type
                Return Nothing
            Case TypeOf e Is GlobalVariableExpression
                Select Case CType(e, GlobalVariableExpression).Name.ToLowerInvariant
                    Case "@@identity" : Return New SqlType("numeric", 0, 38, 0)
                    ' Every other global variable is typed int here, though SQL Server's @@VERSION
                    ' and @@SERVERNAME are nvarchar.
                    Case Else : Return SqlType.Int
                End Select
            Case TypeOf e Is ParenthesisExpression : Return TypeOfExpr(CType(e, ParenthesisExpression).Expression)
            Case TypeOf e Is UnaryExpression : Return TypeOfExpr(CType(e, UnaryExpression).Expression)
            Case TypeOf e Is BinaryExpression
                Dim b = CType(e, BinaryExpression)
                Dim l = TypeOfExpr(b.FirstExpression), r = TypeOfExpr(b.SecondExpression)
                If l Is Nothing OrElse r Is Nothing Then Return Nothing
                Dim t = SqlType.Higher(l, r)
                If t.IsString AndAlso l.IsString AndAlso r.IsString Then
                    Dim n = If(l.Name.StartsWith("n") OrElse r.Name.StartsWith("n"), "nvarchar", "varchar")
                    Return New SqlType(n, If(l.Length < 0 OrElse r.Length < 0, -1, Math.Min(l.Length + r.Length, If(n = "nvarchar", 4000, 8000))))
                End If
                Dim ops = {"+", "-", "*", "/", "%"}
                Dim k = Array.IndexOf({BinaryExpressionType.Add, BinaryExpressionType.Subtract, BinaryExpressionType.Multiply, BinaryExpressionType.Divide, BinaryExpressionType.Modulo}, b.BinaryExpressionType)
                If k >= 0 Then Return SqlType.Arithmetic(ops(k), l, r)
                Return t
            Case TypeOf e Is CastCall : Return TypeOfRef(CType(e, CastCall).DataType, True)
            Case TypeOf e Is ConvertCall : Return TypeOfRef(CType(e, ConvertCall).DataType, True)
            Case TypeOf e Is TryCastCall : Return TypeOfRef(CType(e, TryCastCall).DataType, True)
            Case TypeOf e Is TryConvertCall : Return TypeOfRef(CType(e, TryConvertCall).DataType, True)
            Case TypeOf e Is LeftFunctionCall, TypeOf e Is RightFunctionCall
                Return If(TypeOfExpr(If(TypeOf e Is LeftFunctionCall, CType(e, LeftFunctionCall).Parameters(0), CType(e, RightFunctionCall).Parameters(0))), SqlType.VarChar)
            Case TypeOf e Is SearchedCaseExpression
                Dim c = CType(e, SearchedCaseExpression)
                Dim t As SqlType = TypeOfExpr(c.ElseExpression)
                For Each w In c.WhenClauses : t = SqlType.Higher(t, TypeOfExpr(w.ThenExpression)) : Next
                Return t
            Case TypeOf e Is SimpleCaseExpression
                Dim c = CType(e, SimpleCaseExpression)
                Dim t As SqlType = TypeOfExpr(c.ElseExpression)
                For Each w In c.WhenClauses : t = SqlType.Higher(t, TypeOfExpr(w.ThenExpression)) : Next
                Return t
            Case TypeOf e Is IIfCall
                Dim c = CType(e, IIfCall)
                Return SqlType.Higher(TypeOfExpr(c.ThenExpression), TypeOfExpr(c.ElseExpression))
            Case TypeOf e Is CoalesceExpression
                Dim t As SqlType = Nothing
                For Each x In CType(e, CoalesceExpression).Expressions : t = SqlType.Higher(t, TypeOfExpr(x)) : Next
                Return t
            Case TypeOf e Is NullIfExpression : Return TypeOfExpr(CType(e, NullIfExpression).FirstExpression)
            Case TypeOf e Is ScalarSubquery
                Dim cols = Columns(CType(e, ScalarSubquery).QueryExpression)
                Return If(cols IsNot Nothing AndAlso cols.Count = 1, cols(0).Type, Nothing)
            Case TypeOf e Is ParameterlessCall
                Return If(CType(e, ParameterlessCall).ParameterlessCallType = ParameterlessCallType.CurrentTimestamp, SqlType.DateTime, SqlType.NVarChar)
            Case TypeOf e Is FunctionCall : Return FunctionType(CType(e, FunctionCall))
        End Select
        Return Nothing
    End Function

    Private Function FunctionType(fc As FunctionCall) As SqlType
        Dim name = fc.FunctionName.Value.ToLowerInvariant
        Dim p0 = If(fc.Parameters.Count > 0, TypeOfExpr(fc.Parameters(0)), Nothing)
        If fc.CallTarget IsNot Nothing OrElse S.IsFunction(name) Then Return S.FunctionReturnType(name)
        Select Case name
            Case "count", "datediff", "len", "unicode", "isnumeric"
                Return SqlType.Int
            Case "count_big", "row_number", "rank", "dense_rank", "ntile" : Return SqlType.BigInt
            Case "sum", "avg"
                If p0 IsNot Nothing AndAlso p0.IsExact Then Return New SqlType(p0.Name, 0, 38, p0.Scale)
                If p0 IsNot Nothing AndAlso (p0.Name = "tinyint" OrElse p0.Name = "smallint" OrElse p0.Name = "bit") Then Return SqlType.Int
                Return p0
            Case "min", "max", "abs", "isnull", "first_value", "last_value", "lag", "lead"
                Return p0
            ' All five are typed datetime here, while SQL Server's SYSDATETIME and SYSUTCDATETIME
            ' return datetime2(7).
            Case "getdate", "getutcdate", "sysdatetime", "sysutcdatetime", "current_timestamp" : Return SqlType.DateTime
            Case "newid" : Return SqlType.UniqueIdentifier
            Case "upper", "lower", "ltrim", "rtrim", "trim", "substring", "replace"
                Return If(p0 IsNot Nothing AndAlso p0.IsString, p0, SqlType.VarChar)
            Case "scope_identity" : Return New SqlType("numeric", 0, 38, 0)
            ' Any function not listed, such as YEAR, DATEADD or ROUND, is typed nvarchar here,
            ' while SQL Server types YEAR as int and DATEADD and ROUND from their input.
            Case Else : Return SqlType.NVarChar
        End Select
    End Function
#End Region
End Class
