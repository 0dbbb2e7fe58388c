' SQL Server stand-in: the shared SQLite database, the catalogue of declared types, and the T-SQL interpreter.
Imports System.IO
Imports System.Text.RegularExpressions
Imports Microsoft.Data.Sqlite
Imports Microsoft.SqlServer.TransactSql.ScriptDom

''' <summary>
''' Runs T-SQL by parsing it with ScriptDom and carrying each statement out on one SQLite connection
''' that every session shares, with its own catalogue of tables, procedures and functions kept
''' beside SQLite's. A batch enters through Session.RunBatch and each statement is dispatched in
''' Exec. Queries are rewritten by Translator and run through RunQuery or NonQuery, and Wrap maps
''' SQLite errors onto SQL Server error numbers. Unlike SQL Server, sessions have no separate
''' transactions, and several statements and options are accepted but have no effect.
''' </summary>
Public Class TableDef
    Public Name As String, Cols As New List(Of ColDef)
    Public Function Col(n As String) As ColDef
        Return Cols.FirstOrDefault(Function(c) String.Equals(c.Name, n, StringComparison.OrdinalIgnoreCase))
    End Function
End Class

''' <summary>Where a session's output goes (the TDS connection, or nowhere).</summary>
Public Interface ISink
    Sub Rows(cols As List(Of ColDef), rows As List(Of Object()))
    Sub Done(token As Byte, status As Integer, cmd As Integer, count As Long)
    Sub Message(e As SqlError, isError As Boolean)
    Sub ReturnStatus(v As Integer)
    Sub TranChange(kind As Byte, desc As Long)
End Interface

Public Class NullSink
    Implements ISink
    Public Results As New List(Of (List(Of ColDef), List(Of Object())))
    Public Sub Rows(cols As List(Of ColDef), rows As List(Of Object())) Implements ISink.Rows
        Results.Add((cols, rows))
    End Sub
    Public Sub Done(token As Byte, status As Integer, cmd As Integer, count As Long) Implements ISink.Done
    End Sub
    Public Sub Message(e As SqlError, isError As Boolean) Implements ISink.Message
        If isError Then Console.Error.WriteLine("error " & e.Number & ": " & e.Message) Else Console.Error.WriteLine(e.Message)
    End Sub
    Public Sub ReturnStatus(v As Integer) Implements ISink.ReturnStatus
    End Sub
    Public Sub TranChange(kind As Byte, desc As Long) Implements ISink.TranChange
    End Sub
End Class

Public Class Var
    Public Type As SqlType, Value As Object
End Class

Public Class Cursor
    Public Sel As SelectStatement, Rows As List(Of Object()), Pos As Integer
End Class

''' <summary>Variables of one batch, procedure or function call.</summary>
Public Class Frame
    Public Vars As New Dictionary(Of String, Var)(StringComparer.OrdinalIgnoreCase)
    Public TableVars As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
    Public Cursors As New Dictionary(Of String, Cursor)(StringComparer.OrdinalIgnoreCase)
    Public Temps As New List(Of String)
    Public InProc As Boolean, ReturnValue As Object, ProcName As String = ""

    Public Function HasVar(n As String) As Boolean
        Return Vars.ContainsKey(n)
    End Function
    Public Function VarType(n As String) As SqlType
        Dim v As Var = Nothing
        Return If(Vars.TryGetValue(n, v), v.Type, Nothing)
    End Function
    Public Function TableVar(n As String) As String
        Dim k As String = Nothing
        If Not TableVars.TryGetValue(n, k) Then Throw New SqlError(1087, "Must declare the table variable """ & n & """.", 15)
        Return k
    End Function
    Public Sub Declare_(n As String, t As SqlType, Optional v As Object = Nothing)
        Vars(n) = New Var With {.Type = t, .Value = ConvertTo(t, v)}
    End Sub
    Public Sub SetVar(n As String, v As Object)
        Dim x As Var = Nothing
        If Not Vars.TryGetValue(n, x) Then Throw New SqlError(137, "Must declare the scalar variable """ & n & """.", 15)
        x.Value = ConvertTo(x.Type, v, -1, Nothing)
    End Sub
End Class

Public Class Engine
    Public Shared Db As SqliteConnection
    Public Shared ReadOnly Lock As New Object
    Public Shared ReadOnly Tables As New Dictionary(Of String, TableDef)(StringComparer.OrdinalIgnoreCase)
    Public Shared ReadOnly Procs As New Dictionary(Of String, ProcedureStatementBodyBase)(StringComparer.OrdinalIgnoreCase)
    Public Shared ReadOnly Funcs As New Dictionary(Of String, FunctionStatementBody)(StringComparer.OrdinalIgnoreCase)
    Public Shared ReadOnly Sessions As New List(Of Session)
    Public Shared DbName As String = "AW"
    <ThreadStatic> Public Shared Current As Session
    <ThreadStatic> Public Shared UdfError As SqlError
    Private Shared NextDesc As Long = 1

    Public Shared Sub Open(path As String, schemaDir As String)
        Dim isNew = path Is Nothing OrElse Not File.Exists(path)
        Db = New SqliteConnection(New SqliteConnectionStringBuilder With {.DataSource = If(path, ":memory:"), .Pooling = False}.ToString())
        Db.Open()
        Dim rc As Integer
        SQLitePCL.raw.sqlite3_db_config(Db.Handle, SQLitePCL.raw.SQLITE_DBCONFIG_DQS_DML, 0, rc)
        SQLitePCL.raw.sqlite3_db_config(Db.Handle, SQLitePCL.raw.SQLITE_DBCONFIG_DQS_DDL, 0, rc)
        Db.CreateCollation("CI", Function(a As String, b As String) String.Compare(a.TrimEnd(" "c), b.TrimEnd(" "c), StringComparison.OrdinalIgnoreCase))
        Conv.Register(Db)
        Sql("PRAGMA journal_mode=" & If(path Is Nothing, "MEMORY", "WAL") & "; PRAGMA synchronous=OFF; PRAGMA foreign_keys=OFF;")
        Sql("CREATE TABLE IF NOT EXISTS __tsql_modules (name TEXT PRIMARY KEY, kind TEXT, body TEXT)")
        If isNew AndAlso schemaDir IsNot Nothing AndAlso Directory.Exists(schemaDir) Then
            Dim s = NewSession(New NullSink())
            For Each f In Directory.GetFiles(schemaDir, "*.sql").OrderBy(Function(x) System.IO.Path.GetFileName(x), StringComparer.Ordinal)
                For Each batch In Regex.Split(File.ReadAllText(f), "^\s*GO\s*;?\s*$", RegexOptions.Multiline Or RegexOptions.IgnoreCase)
                    If batch.Trim() = "" Then Continue For
                    s.Errors = 0
                    s.RunBatch(batch, New Frame())
                    If s.Errors > 0 Then Console.Error.WriteLine("  in " & System.IO.Path.GetFileName(f) & ": " & Left(batch.Trim(), 200))
                Next
            Next
            s.Close()
        Else
            LoadCatalogue()
        End If
    End Sub

    Public Shared Function Sql(text As String, ParamArray ps As Object()) As Object
        Using c = Db.CreateCommand()
            c.CommandText = text
            For i = 0 To ps.Length - 1
                c.Parameters.AddWithValue("@p" & i, If(ToStore(ps(i)), DBNull.Value))
            Next
            Return c.ExecuteScalar()
        End Using
    End Function

    ''' <summary>Rebuilds the catalogue and modules from an existing database file.</summary>
    Public Shared Sub LoadCatalogue()
        Tables.Clear()
        Dim names As New List(Of String)
        Using c = Db.CreateCommand()
            c.CommandText = "SELECT name FROM sqlite_master WHERE type IN ('table','view') AND name NOT LIKE 'sqlite_%' AND name <> '__tsql_modules'"
            Using r = c.ExecuteReader()
                While r.Read() : names.Add(r.GetString(0)) : End While
            End Using
        End Using
        For Each n In names
            ReadTable(n, "main")
        Next
        Using c = Db.CreateCommand()
            c.CommandText = "SELECT kind, body FROM __tsql_modules"
            Using r = c.ExecuteReader()
                While r.Read()
                    For Each st In Session.Parse(r.GetString(1))
                        If TypeOf st Is FunctionStatementBody Then Funcs(ModName(CType(st, FunctionStatementBody).Name)) = CType(st, FunctionStatementBody)
                        If TypeOf st Is ProcedureStatementBody Then Procs(ModName(CType(st, ProcedureStatementBody).ProcedureReference.Name)) = CType(st, ProcedureStatementBodyBase)
                    Next
                End While
            End Using
        End Using
    End Sub

    Public Shared Sub ReadTable(n As String, schema As String)
        Dim td As New TableDef With {.Name = n}
        Dim sqlText = CStr(If(Sql("SELECT sql FROM " & If(schema = "temp", "sqlite_temp_master", "sqlite_master") & " WHERE name = @p0", n), ""))
        Using c = Db.CreateCommand()
            c.CommandText = "PRAGMA " & schema & ".table_info(" & Translator.Q(n) & ")"
            Using r = c.ExecuteReader()
                While r.Read()
                    Dim decl = If(r.IsDBNull(2), "", r.GetString(2))
                    Dim isIdent = decl = "INTEGER" AndAlso r.GetInt32(5) = 1 AndAlso sqlText.ToUpperInvariant().Contains("AUTOINCREMENT")
                    td.Cols.Add(New ColDef(r.GetString(1), SqlType.Parse(decl), isIdent) With {.NotNull = r.GetInt32(3) = 1, .IsKey = r.GetInt32(5) > 0, .BaseTable = If(schema = "temp", Nothing, n), .BaseCol = r.GetString(1)})
                End While
            End Using
        End Using
        Tables(n) = td
    End Sub

    Public Shared Function ModName(son As SchemaObjectName) As String
        Return son.BaseIdentifier.Value.ToLowerInvariant()
    End Function

    Public Shared Function FindTable(n As String) As TableDef
        Dim t As TableDef = Nothing
        Return If(Tables.TryGetValue(n, t), t, Nothing)
    End Function

    Public Shared Function FindFunction(n As String) As FunctionStatementBody
        Dim f As FunctionStatementBody = Nothing
        Return If(Funcs.TryGetValue(n, f), f, Nothing)
    End Function

    ''' <summary>
    ''' Unlike OBJECT_ID in SQL Server, which reads the id from the catalogue, this hashes the name
    ''' alone and drops any schema or database part. A local temporary table is stored under its
    ''' session-suffixed key, so a name such as tempdb..#t gives null here even when the table
    ''' exists.
    ''' </summary>
    Public Shared Function ObjectId(n As String) As Object
        If n Is Nothing Then Return Nothing
        n = n.Split("."c).Last().Trim("["c, "]"c)
        If Tables.ContainsKey(n) OrElse Procs.ContainsKey(n) OrElse Funcs.ContainsKey(n) Then Return CLng(Math.Abs(n.ToLowerInvariant().GetHashCode()) Mod 2000000000 + 1)
        Return Nothing
    End Function

    Public Shared Function NewSession(sink As ISink) As Session
        Static nextId As Integer = 50
        Dim s As New Session With {.Sink = sink}
        SyncLock Sessions
            nextId += 1 : s.Id = nextId : Sessions.Add(s)
        End SyncLock
        Return s
    End Function

    ''' <summary>Runs f inside a SQLite callback, keeping the SQL Server error for the statement that called it.</summary>
    Public Shared Function Guard(f As Func(Of Object)) As Object
        Try
            Return f()
        Catch ex As SqlError
            UdfError = ex : Throw
        End Try
    End Function

    Public Shared Function CallUdf(name As String, args As Object()) As Object
        Return Current.CallFunction(name, args)
    End Function

    ' ---- transactions: one SQLite transaction, shared while any session has one open ----
    Private Shared Function OthersInTx(s As Session) As Boolean
        SyncLock Sessions
            Return Sessions.Any(Function(o) o IsNot s AndAlso o.TranCount > 0)
        End SyncLock
    End Function

    ''' <summary>
    ''' All sessions share one SQLite transaction. BEGIN runs only when no other session holds one,
    ''' and COMMIT or ROLLBACK only when none is left open. A session that rolls back while another
    ''' is still in a transaction therefore undoes nothing, and its changes share the other
    ''' session's outcome; in SQL Server each session's transaction is its own.
    ''' </summary>
    Public Shared Sub BeginTx(s As Session)
        If s.TranCount = 0 Then
            If Not OthersInTx(s) Then Sql("BEGIN")
            s.TxDesc = Threading.Interlocked.Increment(NextDesc)
            s.Sink.TranChange(8, s.TxDesc)
        End If
        s.TranCount += 1
    End Sub

    Public Shared Sub CommitTx(s As Session)
        If s.TranCount = 0 Then Throw New SqlError(3902, "The COMMIT TRANSACTION request has no corresponding BEGIN TRANSACTION.")
        s.TranCount -= 1
        If s.TranCount = 0 Then
            If Not OthersInTx(s) Then Sql("COMMIT")
            s.Savepoints.Clear()
            s.Sink.TranChange(9, s.TxDesc)
        End If
    End Sub

    Public Shared Sub RollbackTx(s As Session, Optional name As String = Nothing)
        If s.TranCount = 0 Then Throw New SqlError(3903, "The ROLLBACK TRANSACTION request has no corresponding BEGIN TRANSACTION.")
        If name IsNot Nothing AndAlso s.Savepoints.Contains(name) Then
            Sql("ROLLBACK TO " & Translator.Q("sp_" & name)) : SyncCatalogue() : Return
        End If
        s.TranCount = 0 : s.Savepoints.Clear()
        If Not OthersInTx(s) Then Sql("ROLLBACK") : SyncCatalogue()
        s.Sink.TranChange(10, s.TxDesc)
    End Sub

    ''' <summary>After a rollback: forget tables that are gone, re-read those that came back.</summary>
    Public Shared Sub SyncCatalogue()
        Dim live As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        For Each sch In {"main", "temp"}
            Using c = Db.CreateCommand()
                c.CommandText = "SELECT name FROM " & If(sch = "main", "sqlite_master", "sqlite_temp_master") & " WHERE type IN ('table','view') AND name NOT LIKE 'sqlite_%'"
                Using r = c.ExecuteReader()
                    While r.Read() : live(r.GetString(0)) = sch : End While
                End Using
            End Using
        Next
        For Each k In Tables.Keys.ToList()
            If Not live.ContainsKey(k) Then Tables.Remove(k)
        Next
        For Each kv In live
            If Not Tables.ContainsKey(kv.Key) AndAlso kv.Key <> "__tsql_modules" Then ReadTable(kv.Key, kv.Value)
        Next
    End Sub
End Class

Public Enum Flow
    Normal
    Break_
    Continue_
    Return_
End Enum

''' <summary>One client connection's state, and the interpreter of its T-SQL.</summary>
Public Class Session
    Public Id As Integer, Sink As ISink
    Public NoCount, XactAbort, FmtOnly, NoBrowse As Boolean
    Public TranCount As Integer, TxDesc As Long
    Public Savepoints As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
    Public LastIdentity As Object, RowCount As Long, LastError As Integer, FetchStatus As Integer = -1
    Public CurErr As SqlError, Errors As Integer
    Public Temps As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
    Private TryDepth As Integer, Depth As Integer, TvCount As Integer, RowVals As Object()

    Public Const DONE As Byte = &HFD, DONEPROC As Byte = &HFE, DONEINPROC As Byte = &HFF

    Public Function TempKey(n As String) As String
        Return If(n.StartsWith("##"), n, n & "~" & Id)
    End Function

    ''' <summary>Back to a fresh connection's state (pooled connection reset).</summary>
    Public Sub Reset()
        If TranCount > 0 Then
            Dim saved = Sink
            Sink = New NullSink()
            Try : Engine.RollbackTx(Me) : Catch : End Try
            Sink = saved
        End If
        For Each t In Temps.ToList()
            Try : Engine.Sql("DROP TABLE IF EXISTS temp." & Translator.Q(t)) : Catch : End Try
            Engine.Tables.Remove(t)
        Next
        Temps.Clear()
        NoCount = False : XactAbort = False : FmtOnly = False : NoBrowse = False : LastIdentity = Nothing : RowCount = 0 : LastError = 0 : CurErr = Nothing
    End Sub

    Public Sub Close()
        Reset()
        SyncLock Engine.Sessions
            Engine.Sessions.Remove(Me)
        End SyncLock
    End Sub

    Public Shared Function Parse(sql As String) As List(Of TSqlStatement)
        Dim errs As IList(Of ParseError) = Nothing
        Dim frag = New TSql160Parser(True).Parse(New StringReader(sql), errs)
        If errs.Count > 0 Then
            Dim errs2 As IList(Of ParseError) = Nothing
            Dim frag2 = New TSql80Parser(True).Parse(New StringReader(sql), errs2)
            If errs2.Count = 0 Then frag = frag2 : errs = errs2
        End If
        If errs.Count > 0 Then Throw New SqlError(102, errs(0).Message, 15) With {.Line = errs(0).Line}
        Return CType(frag, TSqlScript).Batches.SelectMany(Function(b) b.Statements).ToList()
    End Function

    ''' <summary>SQLSTANDIN_TRACE=1 writes each batch to stderr.</summary>
    Public Shared ReadOnly Trace As Boolean = Environment.GetEnvironmentVariable("SQLSTANDIN_TRACE") = "1"

    ''' <summary>Runs a batch; errors go to the sink as ERROR tokens.</summary>
    Public Sub RunBatch(sql As String, f As Frame)
        Engine.Current = Me
        If Trace Then Console.Error.WriteLine("[" & Id & "] " & sql)
        Try
            ExecList(Parse(sql), f)
        Catch ex As Exception
            Report(Wrap(ex))
            If Not TypeOf ex Is SqlError AndAlso Not TypeOf ex Is SqliteException Then Console.Error.WriteLine(ex.ToString())
            If XactAbort AndAlso TranCount > 0 Then Engine.RollbackTx(Me)
        Finally
            DropFrame(f)
        End Try
    End Sub

    Public Sub Report(ex As SqlError)
        Errors += 1 : LastError = ex.Number
        Sink.Message(ex, True)
    End Sub

    Private Sub DropFrame(f As Frame)
        For Each t In f.Temps.Concat(f.TableVars.Values)
            Try : Engine.Sql("DROP TABLE IF EXISTS temp." & Translator.Q(t)) : Catch : End Try
            Engine.Tables.Remove(t) : Temps.Remove(t)
        Next
    End Sub

    ' ================= running SQLite =================
    Private Function Command(sql As String, tr As Translator, f As Frame) As SqliteCommand
        Dim c = Engine.Db.CreateCommand()
        c.CommandText = sql
        For Each p In tr.Params
            Dim parts = p.Split("|"c)
            Dim v As Object
            If parts(1).StartsWith("#") Then
                v = RowVals(CInt(parts(1).Substring(1)))
            ElseIf parts(1).StartsWith("@@") Then
                Select Case parts(1).Substring(2).ToLowerInvariant()
                    Case "identity" : v = LastIdentity
                    Case "rowcount" : v = RowCount
                    Case "error" : v = LastError
                    Case "trancount" : v = TranCount
                    Case "fetch_status" : v = FetchStatus
                    Case "nestlevel" : v = Depth
                    Case "error_message" : v = CurErr?.Message
                    Case "error_number" : v = CurErr?.Number
                    Case "error_severity" : v = CurErr?.Severity
                    Case "error_state" : v = CurErr?.State
                    Case "error_line" : v = CurErr?.Line
                    Case "error_procedure" : v = CurErr?.Proc
                    Case Else : v = Nothing
                End Select
            Else
                v = f.Vars(parts(1)).Value
            End If
            c.Parameters.AddWithValue(parts(0), If(ToStore(v), DBNull.Value))
        Next
        Return c
    End Function

    Private Function Wrap(ex As Exception) As SqlError
        If TypeOf ex Is SqlError Then Return CType(ex, SqlError)
        If Engine.UdfError IsNot Nothing Then
            Dim u = Engine.UdfError : Engine.UdfError = Nothing : Return u
        End If
        Dim m = ex.Message
        Dim mm = Regex.Match(m, "^SQLite Error \d+: '(.*)'\.?$", RegexOptions.Singleline)
        If mm.Success Then m = mm.Groups(1).Value
        Dim clean = Function(s As String) Regex.Replace(s.Replace("temp.", ""), "~\d+", "")
        mm = Regex.Match(m, "^no such table: (.+)$")
        If mm.Success Then Return New SqlError(208, "Invalid object name '" & clean(mm.Groups(1).Value) & "'.")
        mm = Regex.Match(m, "^no such column: ""?([^""]+?)""?(?: - should.*)?$")
        If mm.Success Then Return New SqlError(207, "Invalid column name '" & mm.Groups(1).Value.Split("."c).Last() & "'.")
        mm = Regex.Match(m, "^ambiguous column name: (.+)$")
        If mm.Success Then Return New SqlError(209, "Ambiguous column name '" & mm.Groups(1).Value.Split("."c).Last() & "'.")
        ' Every UNIQUE failure becomes error 2627 naming PK_ plus the table, whether it came from
        ' a primary key, a UNIQUE constraint or a unique index. SQL Server names the actual
        ' constraint and uses 2601 for a unique index.
        mm = Regex.Match(m, "^UNIQUE constraint failed: ([^.]+)\.")
        If mm.Success Then
            Dim t = clean(mm.Groups(1).Value)
            Return New SqlError(2627, "Violation of PRIMARY KEY constraint 'PK_" & t & "'. Cannot insert duplicate key in object 'dbo." & t & "'.", 14)
        End If
        ' The message always ends in INSERT fails, even when an UPDATE set the NULL, where SQL
        ' Server's says UPDATE fails.
        mm = Regex.Match(m, "^NOT NULL constraint failed: ([^.]+)\.(.+)$")
        If mm.Success Then Return New SqlError(515, "Cannot insert the value NULL into column '" & mm.Groups(2).Value & "', table '" & Engine.DbName & ".dbo." & clean(mm.Groups(1).Value) & "'; column does not allow nulls. INSERT fails.")
        mm = Regex.Match(m, "^(?:table|view) ""?([^ ""]+)""? already exists")
        If mm.Success Then Return New SqlError(2714, "There is already an object named '" & clean(mm.Groups(1).Value) & "' in the database.")
        mm = Regex.Match(m, "^near ""(.*)"": syntax error")
        If mm.Success Then Return New SqlError(102, "Incorrect syntax near '" & mm.Groups(1).Value & "'.", 15)
        mm = Regex.Match(m, "^no such function: (.+)$")
        If mm.Success Then Return New SqlError(195, "'" & mm.Groups(1).Value & "' is not a recognized built-in function name.", 15)
        Return New SqlError(50000, m)
    End Function

    Public Function RunQuery(sql As String, tr As Translator, f As Frame, cols As List(Of ColDef)) As List(Of Object())
        Dim rows As New List(Of Object())
        Try
            Engine.UdfError = Nothing
            Using c = Command(sql, tr, f), r = c.ExecuteReader()
                Dim n = r.FieldCount
                If tr.StarUnknown OrElse cols.Count <> n Then
                    Dim old = cols.ToList()
                    cols.Clear()
                    For i = 0 To n - 1
                        Dim nm = r.GetName(i)
                        Dim o = old.FirstOrDefault(Function(x) x.Name = nm AndAlso x.Type IsNot Nothing)
                        cols.Add(New ColDef(If(nm.StartsWith("__c"), "", nm), o?.Type))
                    Next
                End If
                For i = 0 To n - 1
                    If cols(i).Type Is Nothing Then
                        Dim dn = r.GetDataTypeName(i)
                        If dn <> "INTEGER" AndAlso dn <> "REAL" AndAlso dn <> "TEXT" AndAlso dn <> "BLOB" Then cols(i).Type = SqlType.Parse(dn)
                    End If
                Next
                While r.Read()
                    Dim row(n - 1) As Object
                    r.GetValues(row)
                    For i = 0 To n - 1
                        If TypeOf row(i) Is DBNull Then row(i) = Nothing
                    Next
                    rows.Add(row)
                End While
            End Using
        Catch ex As Exception When Not TypeOf ex Is SqlError OrElse Engine.UdfError IsNot Nothing
            Throw Wrap(ex)
        End Try
        Return rows
    End Function

    Public Function NonQuery(sql As String, tr As Translator, f As Frame) As Integer
        Try
            Engine.UdfError = Nothing
            Using c = Command(sql, tr, f)
                Return c.ExecuteNonQuery()
            End Using
        Catch ex As Exception When Not TypeOf ex Is SqlError OrElse Engine.UdfError IsNot Nothing
            Throw Wrap(ex)
        End Try
    End Function

    Public Function Eval(e As ScalarExpression, f As Frame, Optional ByRef t As SqlType = Nothing) As Object
        Select Case True
            Case TypeOf e Is IntegerLiteral : t = SqlType.Int : Return CLng(CType(e, IntegerLiteral).Value)
            Case TypeOf e Is StringLiteral : t = SqlType.NVarChar : Return CType(e, StringLiteral).Value
            Case TypeOf e Is NullLiteral : Return Nothing
            Case TypeOf e Is VariableReference AndAlso f.HasVar(CType(e, VariableReference).Name)
                Dim v = f.Vars(CType(e, VariableReference).Name) : t = v.Type : Return v.Value
        End Select
        Dim tr As New Translator(Me, f)
        Dim sql = "SELECT " & tr.Xp(e, t)
        Dim rows = RunQuery(sql, tr, f, New List(Of ColDef) From {New ColDef("", t)})
        Return If(rows.Count = 0, Nothing, rows(0)(0))
    End Function

    Private Function Truth(b As BooleanExpression, f As Frame) As Boolean
        Dim tr As New Translator(Me, f)
        Dim sql = "SELECT CASE WHEN " & tr.Pred(b) & " THEN 1 ELSE 0 END"
        Dim rows = RunQuery(sql, tr, f, New List(Of ColDef) From {New ColDef("", SqlType.Int)})
        Return rows.Count > 0 AndAlso CLng(rows(0)(0)) = 1
    End Function

    Private Sub Count(f As Frame, cmd As Integer, n As Long)
        RowCount = n : LastError = 0
        If Not NoCount Then Sink.Done(If(f.InProc, DONEINPROC, DONE), &H11, cmd, n)
    End Sub

    ' ================= statements =================
    Private Shared Function StatementLevel(e As SqlError) As Boolean
        Return {2627, 2601, 515, 547, 8152, 3902, 3903, 8134, 50000}.Contains(e.Number) OrElse e.Severity < 16
    End Function

    Public Function ExecList(list As IList(Of TSqlStatement), f As Frame) As Flow
        For Each st In list
            Dim fl As Flow
            Try
                fl = Exec(st, f)
            Catch ex As SqlError When TryDepth = 0 AndAlso Not XactAbort AndAlso StatementLevel(ex)
                Report(ex) : Continue For
            End Try
            If fl <> Flow.Normal Then Return fl
        Next
        Return Flow.Normal
    End Function

    Private Shared Function Unsupported(what As String) As SqlError
        Return New SqlError(40000, "The SQL Server stand-in does not support " & what & ".")
    End Function

    Public Function Exec(st As TSqlStatement, f As Frame) As Flow
        Select Case True
            Case TypeOf st Is SelectStatement : DoSelect(CType(st, SelectStatement), f)
            Case TypeOf st Is InsertStatement : DoInsert(CType(st, InsertStatement), f)
            Case TypeOf st Is UpdateStatement
                Dim u = CType(st, UpdateStatement)
                Dim tr As New Translator(Me, f)
                Dim def As TableDef = Nothing
                Dim sql = tr.With_(u.WithCtesAndXmlNamespaces) & tr.UpdateSql(u.UpdateSpecification, def)
                If FmtOnly Then Return Flow.Normal
                Count(f, &HC5, NonQuery(sql, tr, f))
            Case TypeOf st Is DeleteStatement
                Dim d = CType(st, DeleteStatement)
                Dim tr As New Translator(Me, f)
                Dim def As TableDef = Nothing
                Dim sql = tr.With_(d.WithCtesAndXmlNamespaces) & tr.DeleteSql(d.DeleteSpecification, def)
                If FmtOnly Then Return Flow.Normal
                Count(f, &HC4, NonQuery(sql, tr, f))
            Case TypeOf st Is DeclareVariableStatement
                For Each d In CType(st, DeclareVariableStatement).Declarations
                    Dim t = SqlType.FromRef(d.DataType)
                    If t.Family = "str" AndAlso t.Len = 0 Then t = New SqlType(t.Name, 1)
                    f.Declare_(d.VariableName.Value, t, If(d.Value Is Nothing, Nothing, Eval(d.Value, f)))
                Next
            Case TypeOf st Is DeclareTableVariableStatement
                Dim body = CType(st, DeclareTableVariableStatement).Body
                TvCount += 1
                ' A table variable is a SQLite temp table, so a ROLLBACK undoes its rows like any
                ' other table's, whereas SQL Server leaves table variables untouched by a
                ' rollback.
                Dim key = body.VariableName.Value & "~" & Id & "~" & TvCount
                CreateTable(key, True, body.Definition, f)
                f.TableVars(body.VariableName.Value) = key
            Case TypeOf st Is SetVariableStatement
                Dim sv = CType(st, SetVariableStatement)
                If sv.CursorDefinition IsNot Nothing Then Throw Unsupported("cursor variables")
                Dim v = Eval(sv.Expression, f)
                f.SetVar(sv.Variable.Name, Combine(f, sv.Variable.Name, sv.AssignmentKind, v))
            Case TypeOf st Is IfStatement
                Dim i = CType(st, IfStatement)
                If Truth(i.Predicate, f) Then Return Exec(i.ThenStatement, f)
                If i.ElseStatement IsNot Nothing Then Return Exec(i.ElseStatement, f)
            Case TypeOf st Is WhileStatement
                Dim w = CType(st, WhileStatement)
                While Truth(w.Predicate, f)
                    Dim fl = Exec(w.Statement, f)
                    If fl = Flow.Break_ Then Exit While
                    If fl = Flow.Return_ Then Return fl
                End While
            Case TypeOf st Is BeginEndBlockStatement : Return ExecList(CType(st, BeginEndBlockStatement).StatementList.Statements, f)
            Case TypeOf st Is TryCatchStatement
                Dim tc = CType(st, TryCatchStatement)
                Dim caught As SqlError = Nothing
                TryDepth += 1
                Try
                    Return ExecList(tc.TryStatements.Statements, f)
                Catch ex As SqlError
                    caught = ex
                Finally
                    TryDepth -= 1
                End Try
                Dim saved = CurErr
                CurErr = caught : LastError = caught.Number
                Try
                    Return ExecList(tc.CatchStatements.Statements, f)
                Finally
                    CurErr = saved
                End Try
            Case TypeOf st Is BeginTransactionStatement : Engine.BeginTx(Me)
            Case TypeOf st Is CommitTransactionStatement : Engine.CommitTx(Me)
            Case TypeOf st Is RollbackTransactionStatement : Engine.RollbackTx(Me, CType(st, RollbackTransactionStatement).Name?.Value)
            Case TypeOf st Is SaveTransactionStatement
                ' TranCount is not checked and SQLite's SAVEPOINT opens a transaction when none is
                ' active, so SAVE TRANSACTION outside a transaction succeeds here; SQL Server
                ' raises error 628.
                Dim n = CType(st, SaveTransactionStatement).Name.Value
                Engine.Sql("SAVEPOINT " & Translator.Q("sp_" & n)) : Savepoints.Add(n)
            Case TypeOf st Is ExecuteStatement : DoExec(CType(st, ExecuteStatement).ExecuteSpecification, f)
            Case TypeOf st Is ReturnStatement
                Dim r = CType(st, ReturnStatement)
                If r.Expression IsNot Nothing Then f.ReturnValue = Eval(r.Expression, f)
                Return Flow.Return_
            Case TypeOf st Is BreakStatement : Return Flow.Break_
            Case TypeOf st Is ContinueStatement : Return Flow.Continue_
            Case TypeOf st Is PrintStatement
                Sink.Message(New SqlError(0, Convert.ToString(Eval(CType(st, PrintStatement).Expression, f), Inv), 0), False)
            Case TypeOf st Is RaiseErrorStatement
                Dim re = CType(st, RaiseErrorStatement)
                Dim msg = Convert.ToString(Eval(re.FirstParameter, f), Inv)
                Dim args = re.OptionalParameters.Select(Function(p) Eval(p, f)).ToList()
                Dim k = 0
                msg = Regex.Replace(msg, "%[-+ 0#]*\d*(?:\.\d+)?[disuxXo]", Function(m)
                                                                               k += 1
                                                                               Return If(k <= args.Count, Convert.ToString(args(k - 1), Inv), "(null)")
                                                                           End Function)
                Dim sev = CInt(Val(Convert.ToString(Eval(re.SecondParameter, f), Inv)))
                Dim e As New SqlError(50000, msg, sev, CInt(Val(Convert.ToString(Eval(re.ThirdParameter, f), Inv)))) With {.Proc = f.ProcName}
                If sev < 11 Then Sink.Message(e, False) Else Throw e
            Case TypeOf st Is ThrowStatement
                Dim th = CType(st, ThrowStatement)
                If th.ErrorNumber Is Nothing Then
                    If CurErr IsNot Nothing Then Throw CurErr
                    Throw New SqlError(10704, "To rethrow an error, a THROW statement must be used inside a CATCH block.", 15)
                End If
                Throw New SqlError(CInt(Eval(th.ErrorNumber, f)), Convert.ToString(Eval(th.Message, f), Inv), 16, CInt(Eval(th.State, f)))
            Case TypeOf st Is PredicateSetStatement
                Dim ps = CType(st, PredicateSetStatement)
                ' Only these four ON/OFF options are kept; any other, such as ANSI_NULLS or
                ' QUOTED_IDENTIFIER, is accepted without effect.
                If ps.Options.HasFlag(SetOptions.NoCount) Then NoCount = ps.IsOn
                If ps.Options.HasFlag(SetOptions.XactAbort) Then XactAbort = ps.IsOn
                If ps.Options.HasFlag(SetOptions.FmtOnly) Then FmtOnly = ps.IsOn
                If ps.Options.HasFlag(SetOptions.NoBrowsetable) Then NoBrowse = ps.IsOn
            ' These statements are accepted and do nothing, unlike SQL Server. SET ROWCOUNT does
            ' not limit rows, IDENTITY_INSERT, TEXTSIZE, STATISTICS and isolation levels change
            ' nothing, and USE does not switch database. DROP INDEX keeps the index, and ALTER
            ' TABLE constraint changes are not applied.
            Case TypeOf st Is SetCommandStatement, TypeOf st Is SetRowCountStatement, TypeOf st Is SetIdentityInsertStatement, TypeOf st Is SetTransactionIsolationLevelStatement,
                 TypeOf st Is UseStatement, TypeOf st Is SetTextSizeStatement, TypeOf st Is SetStatisticsStatement, TypeOf st Is SetErrorLevelStatement,
                 TypeOf st Is DropIndexStatement, TypeOf st Is AlterTableConstraintModificationStatement
            Case TypeOf st Is CreateTableStatement
                Dim ct = CType(st, CreateTableStatement)
                If ct.Definition Is Nothing Then Throw Unsupported("CREATE TABLE AS SELECT")
                Dim n = ct.SchemaObjectName.BaseIdentifier.Value
                Dim isTemp = n.StartsWith("#")
                Dim key = If(isTemp, TempKey(n), n)
                CreateTable(key, isTemp, ct.Definition, f)
                If isTemp AndAlso f.InProc Then f.Temps.Add(key)
            Case TypeOf st Is DropTableStatement, TypeOf st Is DropViewStatement
                Dim dt = CType(st, DropObjectsStatement)
                For Each o In dt.Objects
                    Dim n = o.BaseIdentifier.Value
                    Dim key = If(n.StartsWith("#"), TempKey(n), n)
                    If Engine.FindTable(key) Is Nothing Then
                        If dt.IsIfExists Then Continue For
                        Throw New SqlError(3701, "Cannot drop the " & If(TypeOf st Is DropViewStatement, "view", "table") & " '" & n & "', because it does not exist or you do not have permission.", 11)
                    End If
                    Engine.Sql("DROP " & If(TypeOf st Is DropViewStatement, "VIEW ", "TABLE ") & If(n.StartsWith("#"), "temp.", "") & Translator.Q(key))
                    Engine.Tables.Remove(key) : Temps.Remove(key)
                Next
            Case TypeOf st Is ProcedureStatementBody, TypeOf st Is FunctionStatementBody
                SaveModule(st)
            Case TypeOf st Is DropProcedureStatement, TypeOf st Is DropFunctionStatement
                ' A missing procedure or function is dropped without error, where SQL Server
                ' raises error 3701 unless IF EXISTS is given. Either statement also removes a
                ' procedure or a function of that name, whichever kind it is.
                For Each o In CType(st, DropObjectsStatement).Objects
                    Dim n = Engine.ModName(o)
                    Engine.Procs.Remove(n) : Engine.Funcs.Remove(n)
                    Engine.Sql("DELETE FROM __tsql_modules WHERE name = @p0", n)
                Next
            Case TypeOf st Is ViewStatementBody
                Dim v = CType(st, ViewStatementBody)
                Dim tr As New Translator(Me, f)
                Dim cols As New List(Of ColDef)
                Dim names = If(v.Columns.Count > 0, v.Columns.Select(Function(c) c.Value).ToList(), Nothing)
                Dim sql = tr.Query(v.SelectStatement.QueryExpression, cols, names)
                Dim n = v.SchemaObjectName.BaseIdentifier.Value
                If Not TypeOf st Is CreateViewStatement Then Engine.Sql("DROP VIEW IF EXISTS " & Translator.Q(n))
                NonQuery("CREATE VIEW " & Translator.Q(n) & " AS " & sql, tr, f)
                If tr.StarUnknown Then Engine.ReadTable(n, "main") Else Engine.Tables(n) = New TableDef With {.Name = n, .Cols = cols}
            Case TypeOf st Is CreateIndexStatement
                Dim ci = CType(st, CreateIndexStatement)
                Dim tn = ci.OnName.BaseIdentifier.Value
                Dim key = If(tn.StartsWith("#"), TempKey(tn), tn)
                ' IF NOT EXISTS makes a second index with the same name on a table a silent no-op,
                ' where SQL Server raises an error. Included columns and filters are not carried
                ' over.
                Engine.Sql("CREATE " & If(ci.Unique, "UNIQUE ", "") & "INDEX IF NOT EXISTS " & If(tn.StartsWith("#"), "temp.", "") & Translator.Q(key & "_" & ci.Name.Value) & " ON " & Translator.Q(key) & " (" &
                           String.Join(", ", ci.Columns.Select(Function(c) Translator.Q(c.Column.MultiPartIdentifier.Identifiers.Last().Value) & If(c.SortOrder = SortOrder.Descending, " DESC", ""))) & ")")
            Case TypeOf st Is AlterTableAddTableElementStatement
                Dim at = CType(st, AlterTableAddTableElementStatement)
                Dim n = at.SchemaObjectName.BaseIdentifier.Value
                Dim key = If(n.StartsWith("#"), TempKey(n), n)
                Dim td = Engine.FindTable(key)
                If td Is Nothing Then Throw New SqlError(4902, "Cannot find the object """ & n & """ because it does not exist or you do not have permissions.")
                For Each cd In at.Definition.ColumnDefinitions
                    Dim col As ColDef = Nothing
                    Dim text = ColumnSql(cd, f, col, False)
                    Engine.Sql("ALTER TABLE " & If(n.StartsWith("#"), "temp.", "") & Translator.Q(key) & " ADD COLUMN " & text)
                    td.Cols.Add(col)
                Next
            Case TypeOf st Is AlterTableDropTableElementStatement
                Dim at = CType(st, AlterTableDropTableElementStatement)
                Dim n = at.SchemaObjectName.BaseIdentifier.Value
                For Each el In at.AlterTableDropTableElements
                    ' Only columns are dropped; dropping a constraint is skipped without error,
                    ' where SQL Server removes it.
                    If el.TableElementType <> TableElementType.Column Then Continue For
                    Engine.Sql("ALTER TABLE " & Translator.Q(n) & " DROP COLUMN " & Translator.Q(el.Name.Value))
                    Engine.FindTable(n)?.Cols.RemoveAll(Function(c) String.Equals(c.Name, el.Name.Value, StringComparison.OrdinalIgnoreCase))
                Next
            Case TypeOf st Is AlterTableAlterColumnStatement
                Dim ac = CType(st, AlterTableAlterColumnStatement)
                Dim c = Engine.FindTable(ac.SchemaObjectName.BaseIdentifier.Value)?.Col(ac.ColumnIdentifier.Value)
                ' Only the catalogue's type changes. The SQLite column, its stored values and its
                ' nullability stay as they were, and an unknown table or column passes silently.
                ' SQL Server converts the column's data and raises an error for a missing one.
                If c IsNot Nothing AndAlso ac.DataType IsNot Nothing Then c.Type = SqlType.FromRef(ac.DataType)
            Case TypeOf st Is TruncateTableStatement
                Dim n = CType(st, TruncateTableStatement).TableName.BaseIdentifier.Value
                Dim key = If(n.StartsWith("#"), TempKey(n), n)
                Engine.Sql("DELETE FROM " & If(n.StartsWith("#"), "temp.", "") & Translator.Q(key))
                ' Deleting the sqlite_sequence row restarts numbering at 1, not at the declared
                ' seed as SQL Server's TRUNCATE TABLE does.
                Try : Engine.Sql("DELETE FROM " & If(n.StartsWith("#"), "temp.", "") & "sqlite_sequence WHERE name = @p0", key) : Catch : End Try
            Case TypeOf st Is DeclareCursorStatement
                Dim dc = CType(st, DeclareCursorStatement)
                f.Cursors(dc.Name.Value) = New Cursor With {.Sel = dc.CursorDefinition.Select}
            Case TypeOf st Is OpenCursorStatement
                Dim cu = GetCursor(CType(st, OpenCursorStatement).Cursor, f)
                Dim tr As New Translator(Me, f)
                Dim cols As New List(Of ColDef)
                cu.Rows = RunQuery(tr.SelectSql(cu.Sel, cols), tr, f, cols) : cu.Pos = 0
            Case TypeOf st Is FetchCursorStatement
                Dim fc = CType(st, FetchCursorStatement)
                Dim cu = GetCursor(fc.Cursor, f)
                If fc.FetchType IsNot Nothing AndAlso fc.FetchType.Orientation <> FetchOrientation.Next AndAlso fc.FetchType.Orientation <> FetchOrientation.None Then Throw Unsupported("FETCH " & fc.FetchType.Orientation.ToString())
                If cu.Rows IsNot Nothing AndAlso cu.Pos < cu.Rows.Count Then
                    ' The number of INTO variables is not compared with the cursor's columns,
                    ' whereas SQL Server raises an error when they differ.
                    For i = 0 To fc.IntoVariables.Count - 1
                        f.SetVar(fc.IntoVariables(i).Name, cu.Rows(cu.Pos)(i))
                    Next
                    cu.Pos += 1 : FetchStatus = 0
                Else
                    FetchStatus = -1
                End If
            Case TypeOf st Is CloseCursorStatement : GetCursor(CType(st, CloseCursorStatement).Cursor, f).Rows = Nothing
            Case TypeOf st Is DeallocateCursorStatement : f.Cursors.Remove(CType(st, DeallocateCursorStatement).Cursor.Name.Value)
            Case Else
                Throw Unsupported(st.GetType().Name)
        End Select
        Return Flow.Normal
    End Function

    Private Function GetCursor(c As CursorId, f As Frame) As Cursor
        Dim cu As Cursor = Nothing
        If Not f.Cursors.TryGetValue(c.Name.Value, cu) Then Throw New SqlError(16916, "A cursor with the name '" & c.Name.Value & "' does not exist.")
        Return cu
    End Function

    Private Function Combine(f As Frame, name As String, kind As AssignmentKind, v As Object) As Object
        If kind = AssignmentKind.Equals Then Return v
        Dim cur = f.Vars(name).Value
        If IsNull(cur) OrElse IsNull(v) Then Return Nothing
        Dim a, b As Double
        If kind = AssignmentKind.AddEquals AndAlso f.VarType(name).Family = "str" Then Return CStr(cur) & Convert.ToString(v, Inv)
        TryNum(cur, a) : TryNum(v, b)
        Select Case kind
            Case AssignmentKind.AddEquals : Return a + b
            Case AssignmentKind.SubtractEquals : Return a - b
            Case AssignmentKind.MultiplyEquals : Return a * b
            Case AssignmentKind.DivideEquals : Return a / b
            Case AssignmentKind.ModEquals : Return a Mod b
            Case AssignmentKind.BitwiseAndEquals : Return CLng(a) And CLng(b)
            Case AssignmentKind.BitwiseOrEquals : Return CLng(a) Or CLng(b)
            Case AssignmentKind.BitwiseXorEquals : Return CLng(a) Xor CLng(b)
        End Select
        Return v
    End Function

    ' ---- SELECT ----
    Private Class VarFinder
        Inherits TSqlFragmentVisitor
        Public Names As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase), Agg As Boolean
        Public Overrides Sub ExplicitVisit(node As VariableReference)
            Names.Add(node.Name)
        End Sub
        Public Overrides Sub ExplicitVisit(node As FunctionCall)
            If {"count", "sum", "avg", "min", "max", "count_big"}.Contains(node.FunctionName.Value.ToLowerInvariant()) Then Agg = True
            MyBase.ExplicitVisit(node)
        End Sub
        Public Overrides Sub ExplicitVisit(node As ScalarSubquery)
        End Sub
    End Class

    ''' <summary>SELECT @v = f(@v, col) FROM ...: assigned row by row, as SQL Server does.</summary>
    Private Function RowByRow(ss As SelectStatement, f As Frame) As Boolean
        Dim qs = TryCast(ss.QueryExpression, QuerySpecification)
        If qs Is Nothing OrElse qs.FromClause Is Nothing OrElse ss.Into IsNot Nothing Then Return False
        Dim svs = qs.SelectElements.OfType(Of SelectSetVariable)().ToList()
        If svs.Count = 0 OrElse svs.Count <> qs.SelectElements.Count Then Return False
        Dim vf As New VarFinder
        For Each sv In svs : sv.Expression.Accept(vf) : Next
        Dim self = svs.Any(Function(sv) sv.AssignmentKind <> AssignmentKind.Equals OrElse vf.Names.Contains(sv.Variable.Name))
        If Not self OrElse vf.Agg OrElse qs.GroupByClause IsNot Nothing Then Return False
        Dim cf As New Translator.ColFinder
        For Each sv In svs : sv.Expression.Accept(cf) : Next
        Dim tr As New Translator(Me, f) With {.OverrideSelect = cf.Cols.Cast(Of ScalarExpression)().ToList()}
        Dim cols As New List(Of ColDef)
        Dim sql = tr.SelectSql(ss, cols)
        Dim rows = RunQuery(sql, tr, f, cols)
        For Each r In rows
            Dim tr2 As New Translator(Me, f) With {.ColParams = New Dictionary(Of ColumnReferenceExpression, Integer)}
            For i = 0 To cf.Cols.Count - 1 : tr2.ColParams(cf.Cols(i)) = i : tr2.ColTypes.Add(cols(i).Type) : Next
            Dim sql2 = "SELECT " & String.Join(", ", svs.Select(Function(sv) tr2.Xp(sv.Expression)))
            RowVals = r
            Dim vals = RunQuery(sql2, tr2, f, svs.Select(Function(x) New ColDef("", Nothing)).ToList())(0)
            For i = 0 To svs.Count - 1
                f.SetVar(svs(i).Variable.Name, Combine(f, svs(i).Variable.Name, svs(i).AssignmentKind, vals(i)))
            Next
        Next
        RowCount = rows.Count : LastError = 0
        Return True
    End Function

    Private Sub DoSelect(ss As SelectStatement, f As Frame)
        If RowByRow(ss, f) Then Return
        Dim tr As New Translator(Me, f) With {.Browse = NoBrowse AndAlso ss.Into Is Nothing}
        Dim cols As New List(Of ColDef)
        Dim sql = tr.SelectSql(ss, cols)
        Dim rows = RunQuery(sql, tr, f, cols)
        If tr.Assigns.Count > 0 Then
            If rows.Count > 0 Then
                Dim last = rows.Last()
                For i = 0 To tr.Assigns.Count - 1
                    f.SetVar(tr.Assigns(i).Var, Combine(f, tr.Assigns(i).Var, tr.Assigns(i).Kind, last(i)))
                Next
            End If
            RowCount = rows.Count : LastError = 0
            Return
        End If
        If ss.Into IsNot Nothing Then
            Dim n = ss.Into.BaseIdentifier.Value
            Dim isTemp = n.StartsWith("#")
            Dim key = If(isTemp, TempKey(n), n)
            If Engine.FindTable(key) IsNot Nothing Then Throw New SqlError(2714, "There is already an object named '" & n & "' in the database.")
            Dim tn = If(isTemp, "temp.", "") & Translator.Q(key)
            Dim td As New TableDef With {.Name = key}
            For i = 0 To cols.Count - 1
                Dim t = InferType(cols(i), rows, i)
                td.Cols.Add(New ColDef(If(cols(i).Name = "", "__c" & i, cols(i).Name), t, cols(i).Identity))
            Next
            Engine.Sql("CREATE " & If(isTemp, "TEMP ", "") & "TABLE " & Translator.Q(key) & " (" & String.Join(", ", td.Cols.Select(Function(c) Translator.Q(c.Name) & " " & c.Type.Decl().Replace("(max)", "(-1)") & If(c.Type.Family = "str", " COLLATE CI", ""))) & ")")
            Engine.Tables(key) = td
            If isTemp Then
                Temps.Add(key)
                If f.InProc Then f.Temps.Add(key)
            End If
            Using c = Engine.Db.CreateCommand()
                c.CommandText = "INSERT INTO " & tn & " VALUES (" & String.Join(", ", td.Cols.Select(Function(x, i) "@p" & i)) & ")"
                For i = 0 To td.Cols.Count - 1 : c.Parameters.Add(New SqliteParameter("@p" & i, Nothing)) : Next
                For Each r In rows
                    For i = 0 To td.Cols.Count - 1 : c.Parameters(i).Value = If(r(i), DBNull.Value) : Next
                    c.ExecuteNonQuery()
                Next
            End Using
            Count(f, &HC1, rows.Count)
            Return
        End If
        RowCount = rows.Count : LastError = 0
        Sink.Rows(cols, If(FmtOnly, New List(Of Object()), rows))
        Sink.Done(If(f.InProc, DONEINPROC, DONE), If(NoCount, 1, &H11), &HC1, rows.Count)
    End Sub

    ''' <summary>A result column's type: declared, or else taken from its values.</summary>
    Public Shared Function InferType(c As ColDef, rows As List(Of Object()), i As Integer) As SqlType
        If c.Type IsNot Nothing Then Return c.Type
        Dim t As SqlType = Nothing
        For Each r In rows
            Dim v = r(i)
            If v Is Nothing Then Continue For
            Dim vt As SqlType
            If TypeOf v Is Long Then
                vt = If(Math.Abs(CLng(v)) > Integer.MaxValue, SqlType.BigInt, SqlType.Int)
            ElseIf TypeOf v Is Double Then
                vt = SqlType.Float
            ElseIf TypeOf v Is Byte() Then
                vt = New SqlType("varbinary", -1)
            Else
                vt = If(CStr(v).Length > 4000, SqlType.NVarMax, SqlType.NVarChar)
            End If
            If t Is Nothing OrElse (t.Family = vt.Family AndAlso vt.Rank > t.Rank) OrElse vt Is SqlType.NVarMax Then t = vt
            If t.Family <> vt.Family AndAlso vt.Family = "str" Then t = vt
            If t.Family = "int" AndAlso vt.Family = "float" Then t = vt
        Next
        Return If(t, SqlType.Int)
    End Function

    ' ---- INSERT ----
    Private Sub DoInsert(ins As InsertStatement, f As Frame)
        Dim tr As New Translator(Me, f)
        Dim spec = ins.InsertSpecification
        If spec.OutputClause IsNot Nothing OrElse spec.OutputIntoClause IsNot Nothing Then Throw Unsupported("INSERT ... OUTPUT")
        Dim def As TableDef = Nothing
        Dim n As Integer
        Dim ei = TryCast(spec.InsertSource, ExecuteInsertSource)
        If ei IsNot Nothing Then
            Dim sql = tr.InsertColumns(spec, def)
            Dim cap As New NullSink
            Dim saved = Sink
            Sink = cap
            Try
                DoExec(ei.Execute, f)
            Finally
                Sink = saved
            End Try
            For Each res In cap.Results
                For Each r In res.Item2
                    Using c = Engine.Db.CreateCommand()
                        c.CommandText = sql
                        For i = 0 To r.Length - 1 : c.Parameters.AddWithValue("@p" & i, If(r(i), DBNull.Value)) : Next
                        Try
                            c.ExecuteNonQuery()
                        Catch ex As SqliteException
                            Throw Wrap(ex)
                        End Try
                    End Using
                    n += 1
                Next
            Next
        Else
            Dim sql = tr.With_(ins.WithCtesAndXmlNamespaces) & tr.InsertSql(spec, def)
            If FmtOnly Then Return
            n = NonQuery(sql, tr, f)
        End If
        If n > 0 AndAlso def.Cols.Any(Function(c) c.Identity) Then LastIdentity = Engine.Sql("SELECT last_insert_rowid()")
        Count(f, &HC3, n)
    End Sub

    ' ---- CREATE TABLE ----
    Private Function ColumnSql(cd As ColumnDefinition, f As Frame, ByRef col As ColDef, pkAllowed As Boolean) As String
        Dim n = cd.ColumnIdentifier.Value
        If cd.ComputedColumnExpression IsNot Nothing Then
            Dim tr0 As New Translator(Me, f)
            Dim t0 As SqlType = Nothing
            Dim x = tr0.Xp(cd.ComputedColumnExpression, t0)
            col = New ColDef(n, t0)
            Return Translator.Q(n) & " AS (" & x & ")"
        End If
        Dim t = SqlType.FromRef(cd.DataType)
        If t.Family = "str" AndAlso t.Len = 0 Then t = New SqlType(t.Name, 1)
        col = New ColDef(n, t, cd.IdentityOptions IsNot Nothing)
        If col.Identity AndAlso pkAllowed Then Return Translator.Q(n) & " INTEGER PRIMARY KEY AUTOINCREMENT"
        Dim sb As New Text.StringBuilder(Translator.Q(n) & " " & t.Decl().Replace("(max)", "(-1)"))
        If t.Family = "str" Then sb.Append(" COLLATE CI")
        ' Only NULL/NOT NULL, PRIMARY KEY, UNIQUE and DEFAULT reach SQLite. CHECK and FOREIGN KEY
        ' constraints are dropped without error, and Open switches foreign keys off, so SQL
        ' Server's checks on them never happen here.
        For Each c In cd.Constraints
            Dim nc = TryCast(c, NullableConstraintDefinition)
            If nc IsNot Nothing AndAlso Not nc.Nullable Then sb.Append(" NOT NULL") : col.NotNull = True
            Dim uc = TryCast(c, UniqueConstraintDefinition)
            If uc IsNot Nothing Then sb.Append(If(uc.IsPrimaryKey AndAlso pkAllowed, " PRIMARY KEY", " UNIQUE"))
        Next
        Dim dc = If(cd.DefaultConstraint, cd.Constraints.OfType(Of DefaultConstraintDefinition)().FirstOrDefault())
        If dc IsNot Nothing Then sb.Append(" DEFAULT (" & Translator.Conform(t, New Translator(Me, f).Xp(dc.Expression), Nothing) & ")")
        Return sb.ToString()
    End Function

    Private Sub CreateTable(key As String, isTemp As Boolean, def As TableDefinition, f As Frame)
        If Engine.FindTable(key) IsNot Nothing Then Throw New SqlError(2714, "There is already an object named '" & key.Split("~"c)(0) & "' in the database.")
        Dim td As New TableDef With {.Name = key}
        Dim hasIdent = def.ColumnDefinitions.Any(Function(c) c.IdentityOptions IsNot Nothing)
        Dim parts As New List(Of String)
        For Each cd In def.ColumnDefinitions
            Dim col As ColDef = Nothing
            Dim pkHere = cd.Constraints.OfType(Of UniqueConstraintDefinition)().Any(Function(u) u.IsPrimaryKey)
            ' When a table has an identity column, a PRIMARY KEY on any other column is written as
            ' UNIQUE without an implied NOT NULL. NULLs are then accepted there, which SQL
            ' Server's primary key refuses.
            parts.Add(ColumnSql(cd, f, col, Not hasIdent OrElse cd.IdentityOptions IsNot Nothing))
            td.Cols.Add(col)
        Next
        For Each c In td.Cols
            If Not isTemp Then c.BaseTable = key : c.BaseCol = c.Name
        Next
        For Each cd In def.ColumnDefinitions
            If cd.Constraints.OfType(Of UniqueConstraintDefinition)().Any(Function(u) u.IsPrimaryKey) Then td.Col(cd.ColumnIdentifier.Value).IsKey = True
        Next
        For Each tc In def.TableConstraints
            Dim uc = TryCast(tc, UniqueConstraintDefinition)
            If uc IsNot Nothing AndAlso uc.Columns.Count > 0 Then
                Dim names = uc.Columns.Select(Function(c) c.Column.MultiPartIdentifier.Identifiers.Last().Value).ToList()
                If uc.IsPrimaryKey Then
                    For Each x In names
                        If td.Col(x) IsNot Nothing Then td.Col(x).IsKey = True
                    Next
                End If
                If hasIdent AndAlso names.Count = 1 AndAlso td.Col(names(0))?.Identity Then Continue For
                parts.Add(If(uc.IsPrimaryKey AndAlso Not hasIdent, "PRIMARY KEY (", "UNIQUE (") & String.Join(", ", names.Select(Function(x) Translator.Q(x))) & ")")
            End If
            Dim dc = TryCast(tc, DefaultConstraintDefinition)
            If dc IsNot Nothing AndAlso dc.Column IsNot Nothing Then Throw Unsupported("table-level DEFAULT constraints")
        Next
        If Not td.Cols.Any(Function(c) c.IsKey) Then
            For Each c In td.Cols.Where(Function(x) x.Identity) : c.IsKey = True : Next
        End If
        Engine.Sql("CREATE " & If(isTemp, "TEMP ", "") & "TABLE " & Translator.Q(key) & " (" & String.Join(", ", parts) & ")")
        Engine.Tables(key) = td
        If isTemp Then Temps.Add(key)
        Dim idc = def.ColumnDefinitions.FirstOrDefault(Function(c) c.IdentityOptions?.IdentitySeed IsNot Nothing)
        If idc IsNot Nothing Then
            Dim seed = CLng(Eval(idc.IdentityOptions.IdentitySeed, f))
            ' Only the seed is applied; the declared increment is ignored and values always rise
            ' by one, unlike SQL Server.
            If seed <> 1 Then Engine.Sql("INSERT INTO " & If(isTemp, "temp.", "") & "sqlite_sequence (name, seq) VALUES (@p0, @p1)", key, seed - 1)
        End If
    End Sub

    Private Sub SaveModule(st As TSqlStatement)
        Dim text = String.Concat(Enumerable.Range(st.FirstTokenIndex, st.LastTokenIndex - st.FirstTokenIndex + 1).Select(Function(i) st.ScriptTokenStream(i).Text))
        ' ALTER is stored as CREATE, and INSERT OR REPLACE in the last step overwrites any module
        ' of that name. CREATE of an existing procedure or function, or ALTER of a missing one,
        ' therefore succeeds here, where SQL Server raises an error.
        text = Regex.Replace(text, "^\s*(CREATE\s+OR\s+ALTER|ALTER)\b", "CREATE", RegexOptions.IgnoreCase)
        Dim fn = TryCast(st, FunctionStatementBody)
        Dim name As String
        If fn IsNot Nothing Then
            If Not TypeOf fn.ReturnType Is ScalarFunctionReturnType Then Throw Unsupported("table-valued functions")
            name = Engine.ModName(fn.Name) : Engine.Funcs(name) = fn
        Else
            Dim pr = CType(st, ProcedureStatementBody)
            name = Engine.ModName(pr.ProcedureReference.Name) : Engine.Procs(name) = pr
        End If
        Engine.Sql("INSERT OR REPLACE INTO __tsql_modules (name, kind, body) VALUES (@p0, @p1, @p2)", name, If(fn Is Nothing, "P", "F"), text)
    End Sub

    ' ---- EXEC ----
    Public Class Arg
        Public Name As String, Value As Object, Type As SqlType, Output As Boolean, Target As String
    End Class

    Private Sub DoExec(spec As ExecuteSpecification, f As Frame)
        Dim sl = TryCast(spec.ExecutableEntity, ExecutableStringList)
        If sl IsNot Nothing Then
            Dim sql = String.Concat(sl.Strings.Select(Function(s0) Convert.ToString(Eval(s0, f), Inv)))
            Dim nf As New Frame With {.InProc = True}
            Try
                ExecList(Parse(sql), nf)
            Finally
                DropFrame(nf)
            End Try
            Return
        End If
        Dim pr = CType(spec.ExecutableEntity, ExecutableProcedureReference)
        Dim name = If(pr.ProcedureReference.ProcedureReference IsNot Nothing, pr.ProcedureReference.ProcedureReference.Name.BaseIdentifier.Value, Convert.ToString(Eval(pr.ProcedureReference.ProcedureVariable, f), Inv).Split("."c).Last().Trim("["c, "]"c))
        Dim args As New List(Of Arg)
        For Each p In pr.Parameters
            Dim a As New Arg With {.Name = p.Variable?.Name, .Output = p.IsOutput}
            Dim t As SqlType = Nothing
            Dim vr = TryCast(p.ParameterValue, VariableReference)
            Dim cr = TryCast(p.ParameterValue, ColumnReferenceExpression)
            If cr IsNot Nothing AndAlso cr.MultiPartIdentifier?.Identifiers.Count = 1 Then
                a.Value = cr.MultiPartIdentifier.Identifiers(0).Value : t = SqlType.NVarChar
            ElseIf TypeOf p.ParameterValue Is DefaultLiteral Then
                Continue For
            Else
                a.Value = Eval(p.ParameterValue, f, t)
            End If
            a.Type = t
            If p.IsOutput AndAlso vr IsNot Nothing Then a.Target = vr.Name
            args.Add(a)
        Next
        Dim rv = CallProc(name, args, f, False)
        For Each a In args.Where(Function(x) x.Target IsNot Nothing)
            f.SetVar(a.Target, a.Value)
        Next
        If spec.Variable IsNot Nothing Then f.SetVar(spec.Variable.Name, rv)
    End Sub

    ''' <summary>Runs a stored procedure (or sp_executesql); output arguments get their new values.</summary>
    Public Function CallProc(name As String, args As List(Of Arg), caller As Frame, rpc As Boolean) As Integer
        Dim nf As New Frame With {.InProc = True, .ProcName = name}
        Dim body As IList(Of TSqlStatement)
        Dim ln = name.ToLowerInvariant()
        Select Case ln
            Case "sp_executesql"
                If args.Count = 0 Then Throw New SqlError(201, "Procedure or function 'sp_executesql' expects parameter '@statement', which was not supplied.")
                body = Parse(Convert.ToString(args(0).Value, Inv))
                Dim decl = If(args.Count > 1, Convert.ToString(args(1).Value, Inv), "")
                Dim ps = ParseParamDecl(decl)
                For i = 2 To args.Count - 1
                    Dim a = args(i)
                    ' A positional argument is declared under the name from the parameter list,
                    ' but a.Name stays null. The copy-back loop after ExecList then skips it, so a
                    ' positional OUTPUT argument gets no value back, unlike SQL Server.
                    Dim pn = If(a.Name, If(i - 2 < ps.Count, ps(i - 2).Item1, "@p" & i))
                    Dim dt = ps.FirstOrDefault(Function(x) String.Equals(x.Item1, pn, StringComparison.OrdinalIgnoreCase)).Item2
                    nf.Declare_(pn, If(dt, If(a.Type, SqlType.NVarChar)), a.Value)
                Next
                For Each p In ps
                    If Not nf.HasVar(p.Item1) Then nf.Declare_(p.Item1, p.Item2)
                Next
            Case "sp_reset_connection" : Reset() : Return 0
            Case Else
                Dim p As ProcedureStatementBodyBase = Nothing
                If Not Engine.Procs.TryGetValue(ln, p) Then Throw New SqlError(2812, "Could not find stored procedure '" & name & "'.")
                body = p.StatementList.Statements
                Dim pos = 0
                ' Arguments that match no parameter are ignored, whereas SQL Server rejects too
                ' many arguments or an unknown parameter name.
                For Each pp In p.Parameters
                    Dim pn = pp.VariableName.Value
                    Dim a = args.FirstOrDefault(Function(x) String.Equals(x.Name, pn, StringComparison.OrdinalIgnoreCase))
                    If a Is Nothing AndAlso pos < args.Count AndAlso args(pos).Name Is Nothing Then a = args(pos)
                    pos += 1
                    Dim t = SqlType.FromRef(pp.DataType)
                    If t.Family = "str" AndAlso t.Len = 0 Then t = New SqlType(t.Name, 1)
                    If a IsNot Nothing Then
                        nf.Declare_(pn, t, a.Value) : a.Name = pn
                    ElseIf pp.Value IsNot Nothing Then
                        nf.Declare_(pn, t, Eval(pp.Value, nf))
                    Else
                        Throw New SqlError(201, "Procedure or function '" & name & "' expects parameter '" & pn & "', which was not supplied.")
                    End If
                Next
        End Select
        Depth += 1
        If Depth > 32 Then Depth = 0 : Throw New SqlError(217, "Maximum stored procedure, function, trigger, or view nesting level exceeded (limit 32).")
        Try
            ExecList(body, nf)
        Finally
            Depth -= 1
            DropFrame(nf)
        End Try
        For Each a In args
            If a.Output AndAlso a.Name IsNot Nothing AndAlso nf.HasVar(a.Name) Then a.Value = nf.Vars(a.Name).Value : a.Type = nf.Vars(a.Name).Type
        Next
        Dim rv = If(IsNull(nf.ReturnValue), 0, CInt(CLng(ConvertTo(SqlType.Int, nf.ReturnValue))))
        If Not rpc AndAlso Depth = 0 Then
            Sink.ReturnStatus(rv)
            Sink.Done(DONEPROC, 1, &HE0, 0)
        End If
        Return rv
    End Function

    Private Shared Function ParseParamDecl(decl As String) As List(Of (String, SqlType))
        Dim r As New List(Of (String, SqlType))
        For Each m As Match In Regex.Matches(decl, "(@[\w@#$]+)\s+(?:AS\s+)?([A-Za-z_]+\s*(?:\(\s*(?:max|\d+)\s*(?:,\s*\d+\s*)?\))?)", RegexOptions.IgnoreCase)
            r.Add((m.Groups(1).Value, SqlType.Parse(m.Groups(2).Value)))
        Next
        Return r
    End Function

    ''' <summary>Evaluates a scalar user function (called from SQLite through tsql_udf).</summary>
    Public Function CallFunction(name As String, args As Object()) As Object
        Dim fn = Engine.FindFunction(name)
        Dim nf As New Frame With {.InProc = True, .ProcName = name}
        For i = 0 To fn.Parameters.Count - 1
            Dim pp = fn.Parameters(i)
            Dim t = SqlType.FromRef(pp.DataType)
            If t.Family = "str" AndAlso t.Len = 0 Then t = New SqlType(t.Name, 1)
            ' A missing argument becomes NULL, extra ones are ignored and parameter defaults are
            ' never used; SQL Server requires exactly one argument per parameter in a scalar
            ' function call.
            nf.Declare_(pp.VariableName.Value, t, If(i < args.Length, args(i), Nothing))
        Next
        Dim savedSink = Sink, savedRc = RowCount
        Sink = New NullSink()
        Depth += 1
        Try
            If Depth > 32 Then Throw New SqlError(217, "Maximum stored procedure, function, trigger, or view nesting level exceeded (limit 32).")
            ExecList(fn.StatementList.Statements, nf)
        Finally
            Depth -= 1 : Sink = savedSink : RowCount = savedRc
            DropFrame(nf)
        End Try
        Return ConvertTo(SqlType.FromRef(CType(fn.ReturnType, ScalarFunctionReturnType).DataType), nf.ReturnValue)
    End Function
End Class
