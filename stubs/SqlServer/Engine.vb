' Stand-in for SQL Server (which can't be had): runs T-SQL batches statement by statement over SQLite,
' one file per database: variables, control flow, transactions, DDL, stored procedures and functions.
Imports System.IO
Imports System.Text.RegularExpressions
Imports Microsoft.SqlServer.TransactSql.ScriptDom
Imports Mono.Data.Sqlite

''' <summary>A T-SQL variable: its declared type and value (a .NET value or DBNull).</summary>
Public Class Variable
    Public Type As SqlType
    Public Value As Object
    Public Sub New(type As SqlType, value As Object)
        Me.Type = type : Me.Value = value
    End Sub
End Class

''' <summary>The scope of a batch, procedure or function: its variables and how its statements ended.</summary>
Public Class Frame
    Public Vars As New Dictionary(Of String, Variable)(StringComparer.OrdinalIgnoreCase)
    Public Returned As Boolean
    Public ReturnValue As Object = 0
    Public Breaking As Boolean
    Public Continuing As Boolean
    Public Text As String = ""
End Class

''' <summary>An argument of EXEC or of an RPC call.</summary>
Public Class ProcArg
    Public Name As String
    Public Value As Object
    Public IsOutput As Boolean
End Class

''' <summary>What SQLite gave back for a query: column names, declared types and rows.</summary>
Public Class QueryResult
    Public Names As New List(Of String)
    Public Decls As New List(Of String)
    Public Rows As New List(Of Object())
End Class

''' <summary>One client's session: its SQLite connection to the current database, and its state.</summary>
Public Class Session
    Public Shared DataDir As String = "data"
    <ThreadStatic> Public Shared Current As Session
    Private Shared ReadOnly ParseCache As New Dictionary(Of String, IList(Of TSqlStatement))
    Private Shared SchemaVersion As Integer
    Private Shared TranCounter As Long

    Public Database As String
    Private Db As SqliteConnection
    Private W As TdsWriter
    Private LastIdentity As Object = DBNull.Value
    Private RowCount As Long
    Private TranCount As Integer
    Private TranId As Long
    Private NoCount As Boolean
    Private Depth As Integer
    Private CacheVersion As Integer = -1
    Private ReadOnly ColumnsCache As New Dictionary(Of String, List(Of ResultColumn))(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly IdentityCache As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly ModuleCache As New Dictionary(Of String, String())(StringComparer.OrdinalIgnoreCase)

    ''' <summary>Opens a database; only a schema script (Create) makes a new one, a login opens one that is there.</summary>
    Public Sub New(database As String, Optional create As Boolean = False)
        Open(database, create)
    End Sub

    Private Sub Open(database As String, create As Boolean)
        If Regex.IsMatch(database, "[\\/:*?""<>|]") Then Throw New SqlError(4060, "Cannot open database """ & database & """ requested by the login. The login failed.", 11)
        Directory.CreateDirectory(DataDir)
        ' Database names are case-insensitive, as on SQL Server: an existing file of another case is that database.
        Dim existing = Directory.GetFiles(DataDir, "*.sqlite").Select(Function(p) Path.GetFileNameWithoutExtension(p)).
                       FirstOrDefault(Function(n) String.Equals(n, database, StringComparison.OrdinalIgnoreCase))
        If existing IsNot Nothing Then database = existing Else If Not create Then Throw New SqlError(4060, "Cannot open database """ & database & """ requested by the login. The login failed.", 11)
        Me.Database = database
        Db = New SqliteConnection("Data Source=" & Path.Combine(DataDir, database & ".sqlite") & ";Version=3;Journal Mode=WAL;Default Timeout=20")
        Db.Open()
        UndoSchema = -1
        Run("CREATE TABLE IF NOT EXISTS __ss_modules (name TEXT PRIMARY KEY COLLATE NOCASE, kind TEXT, sql TEXT)")
        CacheVersion = -1
    End Sub

    Private Sub Run(sql As String, ParamArray values As Object())
        Using cmd = Db.CreateCommand
            cmd.CommandText = sql
            For k = 0 To values.Length - 1
                cmd.Parameters.Add(New SqliteParameter("@p" & k, values(k)))
            Next
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Private Function Scalar(sql As String, ParamArray values As Object()) As Object
        Using cmd = Db.CreateCommand
            cmd.CommandText = sql
            For k = 0 To values.Length - 1
                cmd.Parameters.Add(New SqliteParameter("@p" & k, values(k)))
            Next
            Return cmd.ExecuteScalar
        End Using
    End Function

    Public Sub Close()
        Try
            If TranCount > 0 Then Undo()
            Db.Close()
        Catch ex As Exception
        End Try
    End Sub

#Region "Entry points"
    Public Shared Function Parse(sql As String) As IList(Of TSqlStatement)
        SyncLock ParseCache
            Dim hit As IList(Of TSqlStatement) = Nothing
            If ParseCache.TryGetValue(sql, hit) Then Return hit
        End SyncLock
        Dim errs As IList(Of ParseError) = Nothing
        Dim script = CType(New TSql160Parser(True).Parse(New StringReader(sql), errs), TSqlScript)
        If errs.Count > 0 Then
            ' Every parse error is reported here as number 102, severity 15, with the parser's own
            ' message, whereas SQL Server gives other numbers for some kinds, such as 156 for
            ' incorrect syntax near a keyword.
            Throw New SqlError(102, errs(0).Message, 15) With {.LineNumber = errs(0).Line}
        End If
        Dim list As IList(Of TSqlStatement) = script.Batches.SelectMany(Function(b) b.Statements).ToList
        SyncLock ParseCache
            If ParseCache.Count > 5000 Then ParseCache.Clear()
            ParseCache(sql) = list
        End SyncLock
        Return list
    End Function

    ''' <summary>Runs a SQL batch; its results and errors go to the writer. Returns the error that stopped it, if any.</summary>
    Public Function RunBatch(sql As String, w As TdsWriter) As SqlError
        Current = Me : Me.W = w
        Try
            RunText(sql, New Frame)
            Return Nothing
        Catch ex As Exception
            Dim e = Wrap(ex)
            w.ErrorToken(e)
            Return e
        End Try
    End Function

    Private Sub RunText(sql As String, f As Frame)
        f.Text = sql
        RunList(Parse(sql), f)
    End Sub

    ''' <summary>An RPC: sp_executesql with its typed parameters, or a stored procedure by name.</summary>
    Public Sub RunRpc(name As String, ps As List(Of RpcParam), w As TdsWriter)
        Current = Me : Me.W = w
        Try
            Dim proc = ProcName(name)
            If proc.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase) Then
                Dim f As New Frame
                For Each p In ps.Skip(2)
                    Dim t = p.Info.SqlType
                    f.Vars(p.Name) = New Variable(t, ToType(p.Value, t))
                Next
                RunText(CStr(ps(0).Value), f)
                w.ReturnStatus(0)
                For k = 2 To ps.Count - 1
                    If ps(k).IsOutput Then w.ReturnValue(k, ps(k).Name, ps(k).Info, f.Vars(ps(k).Name).Value)
                Next
            Else
                Dim args = ps.Select(Function(p) New ProcArg With {.Name = If(p.Name = "", Nothing, p.Name), .Value = p.Value, .IsOutput = p.IsOutput}).ToList
                Dim f = CallProc(proc, args)
                w.ReturnStatus(CInt(ToType(f.ReturnValue, SqlType.Int)))
                For k = 0 To ps.Count - 1
                    If ps(k).IsOutput Then
                        Dim v As Variable = Nothing
                        w.ReturnValue(k, ps(k).Name, ps(k).Info, If(f.Vars.TryGetValue(ps(k).Name, v), v.Value, ps(k).Value))
                    End If
                Next
            End If
        Catch ex As Exception
            w.ErrorToken(Wrap(ex))
        End Try
    End Sub

    ''' <summary>Back to a fresh session when a pooled connection is reused: temp tables dropped, transaction rolled back.</summary>
    Public Sub Reset(w As TdsWriter)
        Current = Me : Me.W = w
        Try
            If TranCount > 0 Then Undo()
            Dim temps As New List(Of String)
            Using cmd = Db.CreateCommand
                cmd.CommandText = "SELECT name FROM sqlite_temp_master WHERE type = 'table' AND name NOT LIKE '\_\_ss%' ESCAPE '\'"
                Using r = cmd.ExecuteReader
                    While r.Read : temps.Add(r.GetString(0)) : End While
                End Using
            End Using
            For Each t In temps : Run("DROP TABLE temp." & Translator.Id(t)) : Next
            NoCount = False : LastIdentity = DBNull.Value
        Catch ex As Exception
            Console.Error.WriteLine(ex.Message)
        End Try
    End Sub
#End Region

#Region "Transactions"
    ' A client's transaction takes no SQLite lock, so other sessions can write while it is open, as on
    ' SQL Server (which locks rows, not the database): each of its statements commits on its own, and this
    ' connection's temp triggers write the inverse of every row it changes into temp.__ss_undo. COMMIT
    ' forgets that log; ROLLBACK runs it backwards, in one SQLite transaction.
    Private UndoSchema As Long = -1

    Public Sub BeginTran(w As TdsWriter)
        Me.W = w
        ' Other sessions see this transaction's rows at once, since each statement commits on its
        ' own; on SQL Server at its default READ COMMITTED level they would wait until the COMMIT
        ' or ROLLBACK.
        If TranCount = 0 Then
            StartUndo()
            TranId = Threading.Interlocked.Increment(TranCounter)
            w.TranChange(8, TranId)
        End If
        TranCount += 1
    End Sub

    Public Sub CommitTran(w As TdsWriter)
        Me.W = w
        If TranCount = 0 Then Throw New SqlError(3902, "The COMMIT TRANSACTION request has no corresponding BEGIN TRANSACTION.")
        TranCount -= 1
        If TranCount = 0 Then
            Run("DELETE FROM temp.__ss_tran")
            Run("DELETE FROM temp.__ss_undo")
            w.TranChange(9, TranId)
        End If
    End Sub

    Public Sub RollbackTran(w As TdsWriter)
        Me.W = w
        If TranCount = 0 Then Throw New SqlError(3903, "The ROLLBACK TRANSACTION request has no corresponding BEGIN TRANSACTION.")
        Undo()
        w.TranChange(10, TranId)
    End Sub

    ''' <summary>Switches the undo log on.</summary>
    Private Sub StartUndo()
        SyncUndo()
        Run("INSERT INTO temp.__ss_tran VALUES (1)")
    End Sub

    ''' <summary>
    ''' Gives every table its undo triggers, first and again after any change of the database's schema
    ''' (by any session: a trigger left on a table made anew would stop the writes to it).
    ''' </summary>
    Private Sub SyncUndo()
        Dim version = Convert.ToInt64(Scalar("PRAGMA main.schema_version"))
        If version = UndoSchema Then Return
        Run("CREATE TEMP TABLE IF NOT EXISTS __ss_undo (seq INTEGER PRIMARY KEY, sql TEXT)")
        Run("CREATE TEMP TABLE IF NOT EXISTS __ss_tran (n INTEGER)")
        Dim triggers As New List(Of String), tables As New List(Of String)
        Using cmd = Db.CreateCommand
            cmd.CommandText = "SELECT type, name FROM sqlite_temp_master WHERE type = 'trigger' AND name LIKE '\_\_ss\_undo%' ESCAPE '\' UNION ALL " &
                              "SELECT type, name FROM sqlite_master WHERE type = 'table' AND name NOT LIKE 'sqlite%' AND name NOT LIKE '\_\_ss%' ESCAPE '\'"
            Using r = cmd.ExecuteReader
                While r.Read
                    If r.GetString(0) = "trigger" Then triggers.Add(r.GetString(1)) Else tables.Add(r.GetString(1))
                End While
            End Using
        End Using
        For Each t In triggers : Run("DROP TRIGGER temp." & Translator.Id(t)) : Next
        For Each t In tables : UndoTriggers(t) : Next
        UndoSchema = version
    End Sub

    ''' <summary>The three triggers that log the inverse of an insert, update and delete on a table (rows are found again by rowid).</summary>
    Private Sub UndoTriggers(table As String)
        Dim cols As New List(Of String)
        Using cmd = Db.CreateCommand
            cmd.CommandText = "SELECT name FROM pragma_table_info(@p0)"
            cmd.Parameters.Add(New SqliteParameter("@p0", table))
            Using r = cmd.ExecuteReader
                While r.Read : cols.Add(r.GetString(0)) : End While
            End Using
        End Using
        ' Names go into the logged SQL as literal text, values through quote().
        Dim Lit = Function(sql As String) "'" & sql.Replace("'", "''") & "'"
        Dim t = Translator.Id(table)
        Dim Head = Function(kind As String, timing As String) "CREATE TEMP TRIGGER " & Translator.Id("__ss_undo_" & kind & "_" & table) & " " & timing & " ON main." & t &
                                                                  " WHEN EXISTS (SELECT 1 FROM temp.__ss_tran) BEGIN INSERT INTO __ss_undo (sql) VALUES ("
        Run(Head("i", "AFTER INSERT") & Lit("DELETE FROM main." & t & " WHERE rowid = ") & " || new.rowid); END")
        Run(Head("u", "AFTER UPDATE") & Lit("UPDATE main." & t & " SET rowid = ") & " || old.rowid" &
            String.Concat(cols.Select(Function(c) " || " & Lit(", " & Translator.Id(c) & " = ") & " || quote(old." & Translator.Id(c) & ")")) &
            " || " & Lit(" WHERE rowid = ") & " || new.rowid); END")
        Run(Head("d", "BEFORE DELETE") & Lit("INSERT INTO main." & t & " (rowid" & String.Concat(cols.Select(Function(c) ", " & Translator.Id(c))) & ") VALUES (") &
            " || old.rowid" & String.Concat(cols.Select(Function(c) " || ',' || quote(old." & Translator.Id(c) & ")")) & " || ')'); END")
    End Sub

    ''' <summary>Rolls the open transaction back: its logged inverses, newest first. A row another session has taken since is left to it.</summary>
    Private Sub Undo()
        TranCount = 0
        Run("DELETE FROM temp.__ss_tran")
        SyncUndo()
        Dim steps As New List(Of String)
        Using cmd = Db.CreateCommand
            cmd.CommandText = "SELECT sql FROM temp.__ss_undo ORDER BY seq DESC"
            Using r = cmd.ExecuteReader
                While r.Read : steps.Add(r.GetString(0)) : End While
            End Using
        End Using
        Run("BEGIN IMMEDIATE")
        Try
            For Each s In steps
                Try
                    Run(s)
                Catch ex As SqliteException
                End Try
            Next
            Run("DELETE FROM temp.__ss_undo")
        Finally
            Run("COMMIT")
        End Try
    End Sub
#End Region

#Region "Statements"
    Private Sub RunList(list As IList(Of TSqlStatement), f As Frame)
        For Each st In list
            Try
                Exec(st, f)
            Catch ex As SqlError
                If ex.LineNumber <= 1 Then ex.LineNumber = st.StartLine
                Throw
            End Try
            If f.Returned OrElse f.Breaking OrElse f.Continuing Then Exit For
        Next
    End Sub

    Private Sub Exec(st As TSqlStatement, f As Frame)
        Dim tr As New Translator(Me, f)
        Select Case True
            Case TypeOf st Is SelectStatement : ExecSelect(CType(st, SelectStatement), f)
            Case TypeOf st Is InsertStatement
                Dim target = TargetOf(CType(st, InsertStatement).InsertSpecification.Target)
                Dim n = NonQuery(tr.InsertSql(CType(st, InsertStatement)), tr, f)
                If n > 0 AndAlso IdentityColumn(target) IsNot Nothing Then LastIdentity = Scalar("SELECT last_insert_rowid()")
                Done(&HC3, n)
            Case TypeOf st Is UpdateStatement : Done(&HC5, NonQuery(tr.UpdateSql(CType(st, UpdateStatement)), tr, f))
            Case TypeOf st Is DeleteStatement : Done(&HC4, NonQuery(tr.DeleteSql(CType(st, DeleteStatement)), tr, f))
            Case TypeOf st Is DeclareVariableStatement
                For Each d In CType(st, DeclareVariableStatement).Declarations
                    Dim t = Translator.TypeOfRef(d.DataType)
                    f.Vars(d.VariableName.Value) = New Variable(t, If(d.Value Is Nothing, DBNull.Value, ToType(Evaluate(d.Value, f), t)))
                Next
            Case TypeOf st Is DeclareTableVariableStatement
                Dim b = CType(st, DeclareTableVariableStatement).Body
                ' A table variable becomes a temp table of this connection under the variable's
                ' name, so it outlives its batch or procedure until it is declared again or the
                ' session is reset or closed, unlike SQL Server, where it ends with its batch or
                ' module.
                Dim name = b.VariableName.Value.ToLowerInvariant
                Dim sql = tr.CreateTableSql(name, b.Definition, Nothing)
                ' A function called for each row of a select declares its table again while the select reads:
                ' SQLite drops no table then, so the table of the same columns is emptied instead.
                If Equals(Scalar("SELECT 'CREATE TEMP ' || substr(sql, 8) FROM sqlite_temp_master WHERE type = 'table' AND name = @p0", name), sql) Then
                    Run("DELETE FROM temp." & Translator.Id(name))
                Else
                    Run("DROP TABLE IF EXISTS temp." & Translator.Id(name))
                    Run(sql)
                    SchemaChanged()
                End If
            Case TypeOf st Is SetVariableStatement
                Dim s = CType(st, SetVariableStatement)
                If s.Expression Is Nothing Then Throw Translator.Unsupported("this SET")
                Assign(s.Variable.Name, s.AssignmentKind, s.Expression, f)
            Case TypeOf st Is IfStatement
                Dim s = CType(st, IfStatement)
                If Truth(s.Predicate, f) Then
                    Exec(s.ThenStatement, f)
                ElseIf s.ElseStatement IsNot Nothing Then
                    Exec(s.ElseStatement, f)
                End If
            Case TypeOf st Is WhileStatement
                Dim s = CType(st, WhileStatement)
                While Truth(s.Predicate, f)
                    Exec(s.Statement, f)
                    f.Continuing = False
                    If f.Breaking Then f.Breaking = False : Exit While
                    If f.Returned Then Exit While
                End While
            Case TypeOf st Is BreakStatement : f.Breaking = True
            Case TypeOf st Is ContinueStatement : f.Continuing = True
            Case TypeOf st Is BeginEndBlockStatement : RunList(CType(st, BeginEndBlockStatement).StatementList.Statements, f)
            Case TypeOf st Is ReturnStatement
                Dim e = CType(st, ReturnStatement).Expression
                If e IsNot Nothing Then f.ReturnValue = Evaluate(e, f)
                f.Returned = True
            Case TypeOf st Is BeginTransactionStatement : BeginTran(W)
            Case TypeOf st Is CommitTransactionStatement : CommitTran(W)
            Case TypeOf st Is RollbackTransactionStatement : RollbackTran(W)
            Case TypeOf st Is PredicateSetStatement
                Dim s = CType(st, PredicateSetStatement)
                If s.Options.HasFlag(SetOptions.NoCount) Then NoCount = s.IsOn
            ' These are accepted and do nothing, unlike SQL Server: SET ROWCOUNT and SET TEXTSIZE
            ' cap nothing, an isolation level changes no reads, and CREATE DATABASE, CREATE LOGIN
            ' or CREATE USER make nothing.
            Case TypeOf st Is SetIdentityInsertStatement, TypeOf st Is SetTransactionIsolationLevelStatement, TypeOf st Is SetOnOffStatement,
                 TypeOf st Is SetCommandStatement, TypeOf st Is SetTextSizeStatement, TypeOf st Is SetRowCountStatement,
                 TypeOf st Is CreateDatabaseStatement, TypeOf st Is SecurityStatement, TypeOf st Is CreateSchemaStatement,
                 TypeOf st Is AlterDatabaseStatement, TypeOf st Is CreateLoginStatement, TypeOf st Is CreateUserStatement,
                 TypeOf st Is CreateFullTextCatalogStatement, TypeOf st Is CreateFullTextIndexStatement, TypeOf st Is AlterFullTextIndexStatement,
                 TypeOf st Is DropFullTextIndexStatement, TypeOf st Is DropFullTextCatalogStatement
                ' Settings, security and full-text indexes have nothing to do here (CONTAINS needs no index).
            Case Else : ExecDdl(st, f, tr)
        End Select
    End Sub

    Private Sub Done(curCmd As Integer, n As Long)
        RowCount = n
        W.StatementDone(curCmd, If(NoCount, -1, n))
    End Sub

    Private Function TargetOf(t As TableReference) As String
        If TypeOf t Is NamedTableReference Then Return Translator.TableName(CType(t, NamedTableReference).SchemaObject)
        If TypeOf t Is VariableTableReference Then Return CType(t, VariableTableReference).Variable.Name.ToLowerInvariant
        Return ""
    End Function

    Private Sub Assign(name As String, kind As AssignmentKind, e As ScalarExpression, f As Frame)
        Dim v As Variable = Nothing
        If Not f.Vars.TryGetValue(name, v) Then Throw New SqlError(137, "Must declare the scalar variable """ & name & """.", 15)
        If kind <> AssignmentKind.Equals Then
            Dim op = CType(CInt(kind) - 1, BinaryExpressionType)
            Dim ops = {BinaryExpressionType.Add, BinaryExpressionType.Subtract, BinaryExpressionType.Multiply, BinaryExpressionType.Divide,
                       BinaryExpressionType.Modulo, BinaryExpressionType.BitwiseAnd, BinaryExpressionType.BitwiseOr, BinaryExpressionType.BitwiseXor}
            e = New BinaryExpression With {.BinaryExpressionType = ops(CInt(kind) - 1), .FirstExpression = New VariableReference With {.Name = name}, .SecondExpression = e}
        End If
        v.Value = ToType(Evaluate(e, f), v.Type)
    End Sub

    Private Sub ExecSelect(st As SelectStatement, f As Frame)
        Dim tr As New Translator(Me, f)
        Dim spec = TryCast(st.QueryExpression, QuerySpecification)
        Dim sql = tr.SelectSql(st)
        If spec IsNot Nothing AndAlso spec.SelectElements.Count > 0 AndAlso spec.SelectElements.All(Function(x) TypeOf x Is SelectSetVariable) Then
            Dim res = Query(sql, tr, f)
            RowCount = res.Rows.Count
            If res.Rows.Count = 0 Then Return
            Dim last = res.Rows.Last
            For k = 0 To spec.SelectElements.Count - 1
                Dim sv = CType(spec.SelectElements(k), SelectSetVariable)
                Dim v As Variable = Nothing
                If Not f.Vars.TryGetValue(sv.Variable.Name, v) Then Throw New SqlError(137, "Must declare the scalar variable """ & sv.Variable.Name & """.", 15)
                If sv.AssignmentKind = AssignmentKind.Equals Then
                    v.Value = ToType(last(k), v.Type)
                Else
                    Dim tmp As New Frame
                    tmp.Vars("@a") = New Variable(v.Type, v.Value)
                    tmp.Vars("@b") = New Variable(Nothing, last(k))
                    Assign("@a", sv.AssignmentKind, New VariableReference With {.Name = "@b"}, tmp)
                    v.Value = tmp.Vars("@a").Value
                End If
            Next
            Return
        End If
        Dim result = Query(sql, tr, f)
        Dim cols = Typed(result, tr.Columns(st.QueryExpression))
        If st.Into IsNot Nothing Then
            Dim name = Translator.TableName(st.Into)
            Dim temp = name.StartsWith("#")
            ' The new table gets no identity column, though SQL Server's SELECT INTO carries a
            ' source column's IDENTITY property over; string columns use SQLite's NOCASE, which
            ' folds only ASCII letters, unlike SQL Server's case-insensitive collations.
            Run("CREATE " & If(temp, "TEMP ", "") & "TABLE " & Translator.Id(name) & " (" &
                String.Join(", ", cols.Select(Function(c) Translator.Id(c.Name) & " " & c.Type.ToString & If(c.Type.IsString, " COLLATE NOCASE", ""))) & ")")
            SchemaChanged()
            Dim ins = "INSERT INTO " & Translator.Id(name) & " VALUES (" & String.Join(", ", cols.Select(Function(c, k) "@p" & k)) & ")"
            For Each r In result.Rows
                Run(ins, r.Select(Function(v) ToSqlite(v)).ToArray)
            Next
            Done(&HC1, result.Rows.Count)
            Return
        End If
        W.ResultSet(cols, result.Rows)
        Done(&HC1, result.Rows.Count)
    End Sub

    ''' <summary>
    ''' Gives each result column its SQL Server type: the type worked out from the query, else SQLite's
    ''' declared type of the source column, else the values'. The values are converted to it.
    ''' </summary>
    Private Function Typed(res As QueryResult, inferred As List(Of ResultColumn)) As List(Of ResultColumn)
        If inferred IsNot Nothing AndAlso inferred.Count <> res.Names.Count Then inferred = Nothing
        Dim cols As New List(Of ResultColumn)
        For c = 0 To res.Names.Count - 1
            Dim t = If(inferred IsNot Nothing, inferred(c).Type, Nothing)
            If t Is Nothing Then t = SqlType.Parse(res.Decls(c))
            If t Is Nothing Then
                For Each r In res.Rows
                    Dim vt = TypeOfValue(r(c))
                    If vt Is Nothing Then Continue For
                    If t Is Nothing OrElse t.IsInteger AndAlso (vt.Name = "bigint" OrElse vt.Name = "float") Then t = vt
                    If t.IsString Then Exit For
                Next
            End If
            If t Is Nothing Then t = SqlType.Int
            Try
                For Each r In res.Rows
                    r(c) = If(t.IsString AndAlso Not IsNull(r(c)), ToText(r(c)), ToType(r(c), t))
                Next
            Catch ex As SqlError
                t = SqlType.NVarCharMax
                For Each r In res.Rows
                    If Not IsNull(r(c)) Then r(c) = ToText(r(c))
                Next
            End Try
            cols.Add(New ResultColumn(res.Names(c), t))
        Next
        Return cols
    End Function

    Private Shared Function ProcName(name As String) As String
        Return name.Split("."c).Last.Trim("["c, "]"c)
    End Function
#End Region

#Region "Procedures and functions"
    ''' <summary>Runs a stored procedure with its arguments, by name or by position; its frame holds the OUTPUT values and return status.</summary>
    Public Function CallProc(name As String, args As List(Of ProcArg)) As Frame
        Dim body = TryCast(GetModule(name, "P"), ProcedureStatementBody)
        If body Is Nothing Then Throw New SqlError(2812, "Could not find stored procedure '" & name & "'.")
        Dim f As New Frame
        Dim ps = body.Parameters
        For Each a In args
            If a.Name IsNot Nothing AndAlso Not ps.Any(Function(p) String.Equals(p.VariableName.Value, a.Name, StringComparison.OrdinalIgnoreCase)) Then
                Throw New SqlError(8145, a.Name & " is not a parameter for procedure " & name & ".", 16)
            End If
        Next
        For k = 0 To ps.Count - 1
            Dim p = ps(k)
            Dim pn = p.VariableName.Value
            Dim t = Translator.TypeOfRef(p.DataType)
            Dim a = args.FirstOrDefault(Function(x) String.Equals(x.Name, pn, StringComparison.OrdinalIgnoreCase))
            If a Is Nothing AndAlso k < args.Count AndAlso args(k).Name Is Nothing Then a = args(k) : a.Name = pn
            Dim v As Object
            ' An OUTPUT argument passed as NULL takes the parameter's default when it has one; on
            ' SQL Server a supplied NULL stays NULL.
            If a IsNot Nothing AndAlso Not (TypeOf a.Value Is DBNull AndAlso a.IsOutput AndAlso p.Value IsNot Nothing) Then
                v = a.Value
            ElseIf p.Value IsNot Nothing Then
                v = Evaluate(p.Value, f)
            ElseIf a IsNot Nothing Then
                v = a.Value
            Else
                Throw New SqlError(201, "Procedure or function '" & name & "' expects parameter '" & pn & "', which was not supplied.")
            End If
            f.Vars(pn) = New Variable(t, ToType(v, t))
        Next
        Dim wasInProc = W.InProc
        W.InProc = True
        Depth += 1
        If Depth > 32 Then Depth = 0 : Throw New SqlError(217, "Maximum stored procedure, function, trigger, or view nesting level exceeded (limit 32).")
        Try
            RunList(body.StatementList.Statements, f)
        Catch ex As SqlError
            If ex.Proc = "" Then ex.Proc = name
            Throw
        Finally
            Depth -= 1
            W.InProc = wasInProc
        End Try
        If Not IsNull(f.ReturnValue) Then f.ReturnValue = ToType(f.ReturnValue, SqlType.Int) Else f.ReturnValue = 0
        Return f
    End Function

    ''' <summary>Calls a scalar user function (from SQLite, through ss('udf', ...)); its value comes back as SQLite stores it.</summary>
    Public Function CallFunction(name As String, args As Object()) As Object
        Dim body = TryCast(GetModule(name, "FN"), FunctionStatementBody)
        If body Is Nothing OrElse Not TypeOf body.ReturnType Is ScalarFunctionReturnType Then Throw New SqlError(4121, "Cannot find the user-defined function """ & name & """.")
        ' Too many arguments also give 313 here, where SQL Server reports 8144, too many arguments
        ' specified.
        If args.Length <> body.Parameters.Count Then Throw New SqlError(313, "An insufficient number of arguments were supplied for the procedure or function dbo." & name & ".")
        Dim f As New Frame
        For k = 0 To args.Length - 1
            Dim t = Translator.TypeOfRef(body.Parameters(k).DataType)
            f.Vars(body.Parameters(k).VariableName.Value) = New Variable(t, ToType(args(k), t))
        Next
        Dim savedW = W
        W = New TdsWriter(Stream.Null)
        Depth += 1
        Try
            If Depth > 32 Then Throw New SqlError(217, "Maximum stored procedure, function, trigger, or view nesting level exceeded (limit 32).")
            RunList(body.StatementList.Statements, f)
        Finally
            Depth -= 1
            W = savedW
        End Try
        Return ToSqlite(ToType(f.ReturnValue, Translator.TypeOfRef(CType(body.ReturnType, ScalarFunctionReturnType).DataType)))
    End Function

    Private Sub RefreshCaches()
        If CacheVersion = SchemaVersion Then Return
        ColumnsCache.Clear() : IdentityCache.Clear() : ModuleCache.Clear()
        Using cmd = Db.CreateCommand
            cmd.CommandText = "SELECT name, kind, sql FROM __ss_modules"
            Using r = cmd.ExecuteReader
                While r.Read
                    ModuleCache(r.GetString(0)) = {r.GetString(1), r.GetString(2)}
                End While
            End Using
        End Using
        CacheVersion = SchemaVersion
    End Sub

    Private Sub SchemaChanged()
        Threading.Interlocked.Increment(SchemaVersion)
    End Sub

    Private Function GetModule(name As String, kind As String) As TSqlStatement
        RefreshCaches()
        Dim m As String() = Nothing
        If Not ModuleCache.TryGetValue(ProcName(name), m) OrElse m(0) <> kind Then Return Nothing
        Return Parse(m(1))(0)
    End Function

    Public Function IsFunction(name As String) As Boolean
        RefreshCaches()
        Dim m As String() = Nothing
        Return ModuleCache.TryGetValue(name, m) AndAlso m(0) = "FN"
    End Function

    Public Function FunctionReturnType(name As String) As SqlType
        Dim body = TryCast(GetModule(name, "FN"), FunctionStatementBody)
        If body Is Nothing OrElse Not TypeOf body.ReturnType Is ScalarFunctionReturnType Then Return Nothing
        Return Translator.TypeOfRef(CType(body.ReturnType, ScalarFunctionReturnType).DataType)
    End Function

    ''' <summary>The columns of a table or view with their SQL Server types (from the declarations), or Nothing.</summary>
    Public Function ColumnsOf(table As String) As List(Of ResultColumn)
        RefreshCaches()
        Dim cols As List(Of ResultColumn) = Nothing
        If ColumnsCache.TryGetValue(table, cols) Then Return cols
        cols = New List(Of ResultColumn)
        Using cmd = Db.CreateCommand
            cmd.CommandText = "SELECT name, type, pk FROM pragma_table_info(@p0)"
            cmd.Parameters.Add(New SqliteParameter("@p0", table))
            Using r = cmd.ExecuteReader
                While r.Read
                    cols.Add(New ResultColumn(r.GetString(0), SqlType.Parse(If(r.IsDBNull(1), "", r.GetString(1)))))
                    ' Only an INTEGER PRIMARY KEY column counts as the identity here; on SQL
                    ' Server IDENTITY is a property that any integer column, or decimal column of
                    ' scale 0, can carry, whether it is the primary key or not.
                    If r.GetString(1).ToUpperInvariant = "INTEGER" AndAlso Convert.ToInt64(r.GetValue(2)) = 1 Then IdentityCache(table) = r.GetString(0)
                End While
            End Using
        End Using
        If cols.Count = 0 Then cols = Nothing
        ColumnsCache(table) = cols
        Dim view = TryCast(GetModule(table, "V"), ViewStatementBody)
        If cols IsNot Nothing AndAlso view IsNot Nothing AndAlso cols.Any(Function(c) c.Type Is Nothing) Then
            ' A view's computed columns take their types from its T-SQL.
            Dim inferred = New Translator(Me, New Frame).Columns(view.SelectStatement.QueryExpression)
            If inferred IsNot Nothing AndAlso inferred.Count = cols.Count Then
                For k = 0 To cols.Count - 1
                    If cols(k).Type Is Nothing Then cols(k).Type = inferred(k).Type
                Next
            End If
        End If
        Return cols
    End Function

    Public Function ColumnType(table As String, col As String) As SqlType
        Dim cols = ColumnsOf(table)
        If cols Is Nothing Then Return Nothing
        Return cols.FirstOrDefault(Function(c) String.Equals(c.Name, col, StringComparison.OrdinalIgnoreCase))?.Type
    End Function

    ''' <summary>The identity column of a table (its INTEGER PRIMARY KEY), or Nothing.</summary>
    Public Function IdentityColumn(table As String) As String
        ColumnsOf(table)
        Dim c As String = Nothing
        IdentityCache.TryGetValue(table, c)
        Return c
    End Function
#End Region

#Region "DDL"
    Private Sub ExecDdl(st As TSqlStatement, f As Frame, tr As Translator)
        Select Case True
            Case TypeOf st Is CreateTableStatement
                Dim s = CType(st, CreateTableStatement)
                Dim name = Translator.TableName(s.SchemaObjectName)
                Dim seed As Long
                Run(tr.CreateTableSql(name, s.Definition, seed))
                If seed <> 1 Then Run("INSERT INTO " & If(name.StartsWith("#"), "temp.", "") & "sqlite_sequence (name, seq) VALUES (@p0, @p1)", name, seed - 1)
                For Each ix In s.Definition.Indexes
                    CreateIndex(ix.Name.Value, name, ix.Unique, ix.Columns, Nothing, tr)
                Next
            Case TypeOf st Is CreateIndexStatement
                Dim s = CType(st, CreateIndexStatement)
                CreateIndex(s.Name.Value, Translator.TableName(s.OnName), s.Unique, s.Columns, s.FilterPredicate, tr)
            Case TypeOf st Is ViewStatementBody
                Dim s = CType(st, ViewStatementBody)
                Dim name = Translator.TableName(s.SchemaObjectName)
                If Not TypeOf st Is CreateViewStatement Then Run("DROP VIEW IF EXISTS " & Translator.Id(name))
                Run("CREATE VIEW " & Translator.Id(name) & If(s.Columns.Count > 0, " (" & String.Join(", ", s.Columns.Select(Function(c) Translator.Id(c.Value))) & ")", "") &
                    " AS " & tr.SelectSql(s.SelectStatement))
                Run("INSERT OR REPLACE INTO __ss_modules (name, kind, sql) VALUES (@p0, 'V', @p1)", name, f.Text.Substring(st.StartOffset, st.FragmentLength))
            Case TypeOf st Is ProcedureStatementBody
                Dim s = CType(st, ProcedureStatementBody)
                SaveModule(s.ProcedureReference.Name.BaseIdentifier.Value, "P", st, f)
            Case TypeOf st Is FunctionStatementBody
                Dim s = CType(st, FunctionStatementBody)
                SaveModule(s.Name.BaseIdentifier.Value, "FN", st, f)
            Case Else : Throw Translator.Unsupported(st.GetType.Name)
        End Select
        SchemaChanged()
    End Sub

    Private Sub CreateIndex(name As String, table As String, unique As Boolean, cols As IList(Of ColumnWithSortOrder), filter As BooleanExpression, tr As Translator)
        Run("CREATE " & If(unique, "UNIQUE ", "") & "INDEX " & Translator.Id(table & "$" & name) & " ON " & Translator.Id(table) & " (" &
            String.Join(", ", cols.Select(Function(c) Translator.Id(c.Column.MultiPartIdentifier.Identifiers.Last.Value) & If(c.SortOrder = SortOrder.Descending, " DESC", ""))) & ")" &
            If(filter IsNot Nothing, " WHERE " & tr.Pred(filter), ""))
    End Sub

    ''' <summary>Procedures and functions are kept as their T-SQL text, and parsed again when called.</summary>
    Private Sub SaveModule(name As String, kind As String, st As TSqlStatement, f As Frame)
        Dim text = f.Text.Substring(st.StartOffset, st.FragmentLength)
        RefreshCaches()
        Dim exists = ModuleCache.ContainsKey(name)
        Dim isCreate = TypeOf st Is CreateProcedureStatement OrElse TypeOf st Is CreateFunctionStatement
        Dim isAlter = TypeOf st Is AlterProcedureStatement OrElse TypeOf st Is AlterFunctionStatement
        If isCreate AndAlso exists Then Throw New SqlError(2714, "There is already an object named '" & name & "' in the database.")
        If isAlter AndAlso Not exists Then Throw New SqlError(208, "Invalid object name '" & name & "'.")
        Parse(text)
        Run("INSERT OR REPLACE INTO __ss_modules (name, kind, sql) VALUES (@p0, @p1, @p2)", name, kind, text)
    End Sub
#End Region

#Region "Running SQL on SQLite"
    Private Sub Bind(cmd As SqliteCommand, tr As Translator, f As Frame)
        For Each p In tr.Params
            Dim v As Object
            If p.StartsWith("@__") Then
                v = Special(p.Substring(3))
            Else
                Dim var As Variable = Nothing
                If Not f.Vars.TryGetValue(p, var) Then Throw New SqlError(137, "Must declare the scalar variable """ & If(tr.Spelled.ContainsKey(p), tr.Spelled(p), p) & """.", 15)
                v = var.Value
            End If
            cmd.Parameters.Add(New SqliteParameter(p, ToSqlite(v)))
        Next
    End Sub

    Private Function Special(name As String) As Object
        Select Case name
            Case "identity" : Return LastIdentity
            ' @@ROWCOUNT changes only after insert, update, delete and select statements here; SET
            ' @var = ... leaves it as it was, whereas SQL Server sets it to 1 after a simple
            ' assignment.
            Case "rowcount" : Return RowCount
            Case "trancount" : Return TranCount
        End Select
        Return DBNull.Value
    End Function

    Public Function Query(sql As String, tr As Translator, f As Frame) As QueryResult
        Dim res As New QueryResult
        Using cmd = Db.CreateCommand
            cmd.CommandText = sql
            Bind(cmd, tr, f)
            Using r = cmd.ExecuteReader
                For c = 0 To r.FieldCount - 1
                    res.Names.Add(r.GetName(c))
                    res.Decls.Add(r.GetDataTypeName(c))
                Next
                While r.Read
                    Dim row(r.FieldCount - 1) As Object
                    For c = 0 To r.FieldCount - 1
                        Try
                            row(c) = r.GetValue(c)
                        Catch ex As Exception
                            Try
                                row(c) = r.GetString(c)
                            Catch ex2 As Exception
                                row(c) = DBNull.Value
                            End Try
                        End Try
                    Next
                    res.Rows.Add(row)
                End While
            End Using
        End Using
        Return res
    End Function

    Private Function NonQuery(sql As String, tr As Translator, f As Frame) As Integer
        If UndoSchema <> -1 Then SyncUndo()
        Using cmd = Db.CreateCommand
            cmd.CommandText = sql
            Bind(cmd, tr, f)
            Return Math.Max(0, cmd.ExecuteNonQuery)
        End Using
    End Function

    ''' <summary>The value of an expression: variables and literals directly, anything else through SQLite.</summary>
    Public Function Evaluate(e As ScalarExpression, f As Frame) As Object
        Select Case True
            Case TypeOf e Is VariableReference
                Dim var As Variable = Nothing
                If Not f.Vars.TryGetValue(CType(e, VariableReference).Name, var) Then Throw New SqlError(137, "Must declare the scalar variable """ & CType(e, VariableReference).Name & """.", 15)
                Return var.Value
            Case TypeOf e Is StringLiteral : Return CType(e, StringLiteral).Value
            Case TypeOf e Is IntegerLiteral
                Dim l = CLng(CType(e, IntegerLiteral).Value)
                ' An integer literal beyond the int range stays a bigint here; SQL Server types
                ' such a literal as numeric, so 3000000000 comes out as numeric(10,0).
                Return If(l >= Integer.MinValue AndAlso l <= Integer.MaxValue, CObj(CInt(l)), CObj(l))
            Case TypeOf e Is NullLiteral : Return DBNull.Value
            Case TypeOf e Is ColumnReferenceExpression
                ' EXEC p @x = name: an unquoted word is a string.
                Dim c = CType(e, ColumnReferenceExpression)
                If c.MultiPartIdentifier IsNot Nothing AndAlso c.MultiPartIdentifier.Count = 1 Then Return c.MultiPartIdentifier.Identifiers(0).Value
        End Select
        Dim tr As New Translator(Me, f)
        Dim sql = "SELECT " & tr.Expr(e)
        Dim t = tr.TypeOfExpr(e)
        Dim res = Query(sql, tr, f)
        Dim v = res.Rows(0)(0)
        Return If(t IsNot Nothing, ToType(v, t), v)
    End Function

    Private Function Truth(b As BooleanExpression, f As Frame) As Boolean
        Dim tr As New Translator(Me, f)
        Dim res = Query("SELECT CASE WHEN " & tr.Pred(b) & " THEN 1 ELSE 0 END", tr, f)
        Return Convert.ToInt64(res.Rows(0)(0)) = 1
    End Function

    ''' <summary>An error as SQL Server would number it; SQLite's messages are mapped where the code reads the number.</summary>
    Public Function Wrap(ex As Exception) As SqlError
        If TypeOf ex Is SqlError Then Return CType(ex, SqlError)
        Dim msg = ex.Message
        If TypeOf ex Is SqliteException Then
            Dim m = Regex.Match(msg, "UNIQUE constraint failed: (\w+)\.(\w+)((, \w+\.\w+)*)")
            If m.Success Then Return Duplicate(m.Groups(1).Value, Regex.Matches(m.Value.Substring(m.Value.IndexOf(":"c) + 1), "\.(\w+)").Cast(Of Match).Select(Function(x) x.Groups(1).Value).ToList)
            m = Regex.Match(msg, "NOT NULL constraint failed: (\w+)\.(\w+)")
            ' The message always ends with INSERT fails, even when an UPDATE hit the NOT NULL
            ' column; SQL Server names the statement that failed, as in UPDATE fails.
            If m.Success Then Return New SqlError(515, "Cannot insert the value NULL into column '" & m.Groups(2).Value & "', table '" & Database & ".dbo." & m.Groups(1).Value & "'; column does not allow nulls. INSERT fails.")
            m = Regex.Match(msg, "no such table: (\S+)")
            If m.Success Then Return New SqlError(208, "Invalid object name '" & m.Groups(1).Value.Replace("main.", "") & "'.")
            m = Regex.Match(msg, "(no such column: |has no column named )(\S+)")
            If m.Success Then Return New SqlError(207, "Invalid column name '" & m.Groups(2).Value.Split("."c).Last & "'.")
            If Regex.IsMatch(msg, "has \d+ columns but \d+ values were supplied|\d+ values for \d+ columns") Then
                Return New SqlError(213, "Column name or number of supplied values does not match table definition.")
            End If
            m = Regex.Match(msg, "no such function: (\S+)")
            If m.Success Then Return New SqlError(195, "'" & m.Groups(1).Value & "' is not a recognized built-in function name.", 15)
            m = Regex.Match(msg, "(table|view|index) ""?([^"" ]+)""? already exists")
            If m.Success Then Return New SqlError(2714, "There is already an object named '" & m.Groups(2).Value & "' in the database.")
            m = Regex.Match(msg, "CHECK constraint failed: (.*)")
            ' The message always names INSERT, even for an UPDATE, and gives the constraint as
            ' SQLite reports it; SQL Server names the statement that conflicted.
            If m.Success Then Return New SqlError(547, "The INSERT statement conflicted with the CHECK constraint """ & m.Groups(1).Value.Trim & """.")
            msg = Regex.Replace(msg, "^[^\r\n]*[\r\n]+", "")
        ElseIf TypeOf ex Is SqlError Then
            Return CType(ex, SqlError)
        Else
            Console.Error.WriteLine(ex.ToString)
        End If
        If ex.InnerException IsNot Nothing AndAlso TypeOf ex.InnerException Is SqlError Then Return CType(ex.InnerException, SqlError)
        ' Any other SQLite or engine error comes back as 50000 with SQLite's text, once its first
        ' line is cut, where SQL Server would raise its own numbered error.
        Return New SqlError(50000, msg)
    End Function

    ''' <summary>A duplicate key: 2601 for a unique index, 2627 for a primary key or unique constraint, as SQL Server tells them.</summary>
    Private Function Duplicate(table As String, cols As List(Of String)) As SqlError
        Try
            Using cmd = Db.CreateCommand
                cmd.CommandText = "SELECT il.name, il.origin FROM pragma_index_list(@p0) il WHERE il.""unique"" = 1 AND " &
                                  "(SELECT group_concat(name, ',') FROM (SELECT name FROM pragma_index_info(il.name) ORDER BY seqno)) = @p1"
                cmd.Parameters.Add(New SqliteParameter("@p0", table))
                cmd.Parameters.Add(New SqliteParameter("@p1", String.Join(",", cols)))
                Dim origin = "", ix = ""
                Using r = cmd.ExecuteReader
                    If r.Read Then ix = r.GetString(0) : origin = r.GetString(1)
                End Using
                If origin = "c" Then
                    Return New SqlError(2601, "Cannot insert duplicate key row in object 'dbo." & table & "' with unique index '" & ix.Substring(ix.IndexOf("$"c) + 1) & "'.", 14)
                End If
                Dim pk = origin = "pk" OrElse (origin = "" AndAlso cols.Count = 1 AndAlso String.Equals(IdentityColumn(table), cols(0), StringComparison.OrdinalIgnoreCase))
                ' The constraint name is built from the table, as PK_ or UQ_ followed by the
                ' table's name, not the constraint's own name, and the message leaves out the
                ' duplicate key value that SQL Server adds at its end.
                Return New SqlError(2627, "Violation of " & If(pk, "PRIMARY KEY", "UNIQUE KEY") & " constraint '" & If(pk, "PK_", "UQ_") & table & "'. Cannot insert duplicate key in object 'dbo." & table & "'.", 14)
            End Using
        Catch ex As SqliteException
            Return New SqlError(2601, "Cannot insert duplicate key row in object 'dbo." & table & "'.", 14)
        End Try
    End Function
#End Region
End Class
