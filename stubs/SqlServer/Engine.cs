// Stands in for SQL Server: a session (one client connection) and the T-SQL interpreter.
// Queries and data changes are translated to SQLite (Translate.cs); control flow, variables,
// procedures, functions, transactions and errors are interpreted here.
using System.Text;
using System.Text.RegularExpressions;
using Microsoft.Data.Sqlite;
using Microsoft.SqlServer.TransactSql.ScriptDom;

namespace SqlServerStandIn;

sealed class VarRefs : TSqlFragmentVisitor
{
    public HashSet<string> Names = new(StringComparer.OrdinalIgnoreCase);
    public override void Visit(VariableReference node) => Names.Add(node.Name);
}

public sealed class Var { public TypeInfo Type; public object Value; public string Table; }

public sealed class Cursor { public string Name; public SelectStatement Select; public List<object[]> Rows; public int Pos; }

public sealed class Frame
{
    public Dictionary<string, Var> Vars = new(StringComparer.OrdinalIgnoreCase);
    public Dictionary<string, Cursor> Cursors = new(StringComparer.OrdinalIgnoreCase);
    public string ProcName; public bool InProc; public int TryDepth; public SqlErr CaughtError;
    public List<ResultSet> Capture;   // INSERT ... EXEC collects result sets here
    public Var Get(string name) => Vars.TryGetValue(name, out var v) ? v : null;
}

sealed class ReturnSignal : Exception { public object Value; public ReturnSignal(object v) { Value = v; } }
sealed class BreakSignal : Exception { }
sealed class ContinueSignal : Exception { }

public sealed partial class Session
{
    public TdsOut Out;
    public readonly TdsConnection Conn;
    public readonly int Spid;
    public string Login, Host, App, Db, Status = "sleeping", LastCmd = "AWAITING COMMAND";
    public DateTime LoginTime = DateTime.Now, LastBatch = DateTime.Now;
    public volatile bool Killed;
    public long RowCount; public object Identity, ScopeIdentity; public long LastError;
    public bool NoCount; public int TranCount; public long TranId; SqliteConnection tranConn;
    public Frame CurFrame;
    public string InitialDb;
    public TdsOut PendingOut;

    public TdsOut TakeOut()
    {
        Out = PendingOut ?? new TdsOut();
        PendingOut = null;
        return Out;
    }

    /// <summary>sp_reset_connection: a pooled connection is handed to a new user.</summary>
    public void Reset(TdsOut o)
    {
        RollbackSilently();
        lock (conns) { foreach (var c in conns.Values) try { c.Dispose(); } catch { } conns.Clear(); }
        attached.Clear(); metaDone.Clear(); colCache.Clear(); TempIdentity.Clear();
        NoCount = false; RowCount = 0; Identity = ScopeIdentity = null; LastError = 0;
        o.EnvChange(18, "", "");
        if (!Db.Equals(InitialDb, StringComparison.OrdinalIgnoreCase) && Server.FindDb(InitialDb) != null) { o.EnvChange(1, InitialDb, Db); Db = InitialDb; }
    }
    readonly Dictionary<string, SqliteConnection> conns = new(StringComparer.OrdinalIgnoreCase);
    readonly Dictionary<SqliteConnection, HashSet<string>> attached = new();
    int tmpN;

    public Session(TdsConnection conn, string login, string host, string app)
    {
        Conn = conn; Login = login; Host = host; App = app;
        Spid = Server.Register(this);
    }

    public void Close()
    {
        Server.Unregister(this);
        lock (conns) { foreach (var c in conns.Values) try { c.Dispose(); } catch { } conns.Clear(); }
    }

    public void CloseDb(string db)
    {
        lock (conns)
        {
            if (conns.Remove(db, out var c))
            {
                if (tranConn == c) { tranConn = null; TranCount = 0; }
                try { c.Dispose(); } catch { }
            }
            foreach (var kv in conns.ToList())
                if (attached.TryGetValue(kv.Value, out var set) && set.Contains(db)) { conns.Remove(kv.Key); try { kv.Value.Dispose(); } catch { } }
        }
    }

    public SqliteConnection DbConn => GetConn(Db);

    public SqliteConnection GetConn(string db)
    {
        lock (conns)
        {
            if (conns.TryGetValue(db, out var c)) return c;
            var info = Server.FindDb(db) ?? throw new SqlErr(911, $"Database '{db}' does not exist. Make sure that the name is entered correctly.", 16);
            if (info.State != "ONLINE") throw new SqlErr(942, $"Database '{info.Name}' cannot be opened because it is offline.", 14);
            c = Server.OpenSqlite(info.DataFile);
            Funcs.Register(c, this);
            conns[db] = c;
            return c;
        }
    }

    public string AttachDb(string db)
    {
        var info = Server.FindDb(db) ?? throw new SqlErr(911, $"Database '{db}' does not exist. Make sure that the name is entered correctly.", 16);
        var c = DbConn;
        if (!attached.TryGetValue(c, out var set)) attached[c] = set = new(StringComparer.OrdinalIgnoreCase);
        if (!set.Contains(info.Name))
        {
            using var cmd = c.CreateCommand();
            cmd.CommandText = "ATTACH DATABASE $f AS " + Tr.Q(info.Name);
            cmd.Parameters.AddWithValue("$f", info.DataFile);
            cmd.ExecuteNonQuery();
            set.Add(info.Name);
        }
        return Tr.Q(info.Name);
    }

    public string UserName() => Login.Equals("sa", StringComparison.OrdinalIgnoreCase) || Server.IsSrvRoleMember(Login, "sysadmin") == 1L ? "dbo" : Login;

    // ---------------- entry points ----------------
    static readonly TSql160Parser parserTemplate = null;

    public static TSqlScript Parse(string sql, out IList<ParseError> errors)
    {
        var parser = new TSql160Parser(true);
        using var r = new StringReader(sql);
        return (TSqlScript)parser.Parse(r, out errors);
    }

    public void ExecBatch(string sql, Frame frame)
    {
        LastBatch = DateTime.Now; Status = "runnable"; LastCmd = "SELECT";
        try
        {
            var script = Parse(sql, out var errors);
            if (errors.Count > 0)
            {
                var e = errors[0];
                Console.Error.WriteLine($"[sql] parse error: {e.Message} in: {Trunc(sql)}");
                Out.Message(true, 102, $"Incorrect syntax near '{Near(sql, e.Offset)}'.", 15, 1, "", e.Line);
                Out.Done(0xFD, 0x02, 0, 0);
                return;
            }
            foreach (var batch in script.Batches)
            {
                var f = frame ?? new Frame();
                Source = sql;
                ExecList(batch.Statements, f);
            }
        }
        catch (ReturnSignal) { }
        catch (SqlErr e) { ReportError(e, null); }
        catch (Exception e) when (e is not IOException)
        {
            Console.Error.WriteLine("[engine] " + e);
            ReportError(new SqlErr(50000, "Internal error in the SQL Server stand-in: " + e.Message, 16), null);
        }
        finally { Status = "sleeping"; LastCmd = "AWAITING COMMAND"; }
        Out.Done(0xFD, (ushort)(Out.HadError ? 0x02 : 0), 0, 0);
    }

    public string Source;

    static string Trunc(string s) => s.Length > 300 ? s[..300] + "..." : s;
    static string Near(string sql, int off)
    {
        if (off < 0 || off >= sql.Length) return "";
        var m = Regex.Match(sql[off..], @"^\s*(\w+|\S)");
        return m.Success ? m.Groups[1].Value : "";
    }

    public void ReportError(SqlErr e, Frame f)
    {
        LastError = e.Number;
        if (e.Class <= 10) { Out.Message(false, e.Number, e.Message, e.Class, e.State, f?.ProcName ?? ""); return; }
        Out.Message(true, e.Number, e.Message, e.Class, e.State, f?.ProcName ?? "");
        Out.Done(f != null && f.InProc ? (byte)0xFF : (byte)0xFD, 0x03, 0, 0);
    }

    public void ExecRpc(string name, List<RpcParam> pars)
    {
        LastBatch = DateTime.Now; Status = "runnable";
        int status = 0;
        var outputs = new List<(int ord, RpcParam p, object v)>();
        try
        {
            if (name.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase))
            {
                var f = new Frame { InProc = true };
                string sql = Conv.Str(pars.Count > 0 ? pars[0].Value : "") ?? "";
                string decl = pars.Count > 1 && (pars[1].Name == "" || pars[1].Name.Equals("@params", StringComparison.OrdinalIgnoreCase)) ? Conv.Str(pars[1].Value) : null;
                var declared = ParseParamDecl(decl);
                foreach (var (pn, pt, _) in declared) f.Vars[pn] = new Var { Type = pt };
                int i0 = decl != null ? 2 : 1;
                for (int i = i0; i < pars.Count; i++)
                {
                    var p = pars[i];
                    string pn = p.Name.Length > 0 ? p.Name : (i - i0 < declared.Count ? declared[i - i0].name : "@p" + i);
                    if (!f.Vars.TryGetValue(pn, out var v)) f.Vars[pn] = v = new Var { Type = p.Type };
                    v.Value = Conv.To(v.Type, p.Value);
                }
                ExecInner(sql, f);
                for (int i = i0; i < pars.Count; i++)
                    if (pars[i].Output) outputs.Add((i, pars[i], f.Get(pars[i].Name)?.Value));
            }
            else
            {
                var args = pars.Select(p => new Arg { Name = p.Name.Length > 0 ? p.Name : null, Value = p.Value, Output = p.Output, IsDefault = p.IsDefault }).ToList();
                var f = new Frame();
                status = ExecProcedure(ProcName(name), args, f, true);
                for (int i = 0; i < pars.Count; i++)
                    if (pars[i].Output) outputs.Add((i, pars[i], args[i].OutValue));
            }
        }
        catch (SqlErr e) { ReportError(e, new Frame { InProc = true }); }
        catch (ReturnSignal) { }
        catch (Exception e) when (e is not IOException)
        {
            Console.Error.WriteLine("[engine] " + e);
            ReportError(new SqlErr(50000, "Internal error in the SQL Server stand-in: " + e.Message, 16), new Frame { InProc = true });
        }
        finally { Status = "sleeping"; }
        Out.ReturnStatus(status);
        foreach (var (ord, p, v) in outputs) Out.ReturnValue((ushort)ord, p.Name, p.Type, v);
        Out.Done(0xFE, (ushort)(Out.HadError ? 0x02 : 0), 0xE0, 0);
    }

    static SchemaObjectName ProcName(string rpcName)
    {
        var parts = new List<string>();
        var m = Regex.Matches(rpcName, @"\[((?:[^\]]|\]\])*)\]|""([^""]*)""|([^.\[\]""]+)|\.(?=\.)");
        var sb = new StringBuilder();
        foreach (var id in SplitName(rpcName)) parts.Add(id);
        var so = new SchemaObjectName();
        foreach (var p in parts) so.Identifiers.Add(new Identifier { Value = p });
        return so;
    }

    static List<string> SplitName(string n)
    {
        var res = new List<string>(); var cur = new StringBuilder(); bool br = false;
        for (int i = 0; i < n.Length; i++)
        {
            char c = n[i];
            if (br) { if (c == ']') { if (i + 1 < n.Length && n[i + 1] == ']') { cur.Append(']'); i++; } else br = false; } else cur.Append(c); }
            else if (c == '[') br = true;
            else if (c == '.') { res.Add(cur.ToString().Trim()); cur.Clear(); }
            else if (c != '"') cur.Append(c);
        }
        res.Add(cur.ToString().Trim());
        return res;
    }

    public static List<(string name, TypeInfo type, bool output)> ParseParamDecl(string decl)
    {
        var res = new List<(string, TypeInfo, bool)>();
        if (string.IsNullOrWhiteSpace(decl)) return res;
        int depth = 0; var cur = new StringBuilder(); var parts = new List<string>();
        foreach (char c in decl) { if (c == '(') depth++; if (c == ')') depth--; if (c == ',' && depth == 0) { parts.Add(cur.ToString()); cur.Clear(); } else cur.Append(c); }
        parts.Add(cur.ToString());
        foreach (var p in parts)
        {
            var m = Regex.Match(p.Trim(), @"^(@[\w@#$]+)\s+(?:AS\s+)?(.+?)(\s+(OUTPUT|OUT))?(\s*=\s*.*)?$", RegexOptions.IgnoreCase);
            if (!m.Success) continue;
            res.Add((m.Groups[1].Value, TypeInfo.Parse(m.Groups[2].Value) ?? TypeInfo.NVarCharMax, m.Groups[3].Success));
        }
        return res;
    }

    /// <summary>Runs T-SQL text inside a procedure-like frame (sp_executesql, EXEC(@sql)).</summary>
    public void ExecInner(string sql, Frame f)
    {
        var script = Parse(sql, out var errors);
        if (errors.Count > 0)
        {
            Console.Error.WriteLine($"[sql] parse error: {errors[0].Message} in: {Trunc(sql)}");
            throw new SqlErr(102, $"Incorrect syntax near '{Near(sql, errors[0].Offset)}'.", 15);
        }
        var saved = Source; Source = sql;
        try { foreach (var b in script.Batches) ExecList(b.Statements, f); }
        finally { Source = saved; }
    }

    // ---------------- statement lists ----------------
    public void ExecList(IList<TSqlStatement> stmts, Frame f)
    {
        foreach (var st in stmts)
        {
            if (Killed) throw new SqlErr(0, "Session killed.", 20) { AbortBatch = true };
            try
            {
                try { Exec(st, f); }
                catch (Exception e) when (e is not SqlErr && e is not ReturnSignal && e is not BreakSignal && e is not ContinueSignal)
                {
                    Console.Error.WriteLine("[engine] " + e);
                    if (e is SqliteException se) throw Map(se, st.GetType().Name);
                    throw new SqlErr(50000, "Internal error in the SQL Server stand-in: " + e.Message, 16);
                }
            }
            catch (SqlErr e) when (f.TryDepth == 0 && !e.AbortBatch)
            {
                ReportError(e, f);
            }
        }
    }

    void Done(Frame f, byte curCmd, long count, bool counted = true)
    {
        ushort st = 0x01;
        if (counted && !NoCount) st |= 0x10;
        Out.Done(f.InProc ? (byte)0xFF : (byte)0xFD, st, curCmd, count);
    }

    void Exec(TSqlStatement st, Frame f)
    {
        switch (st)
        {
            case SelectStatement sel: Select(sel, f); return;
            case InsertStatement ins: Insert(ins.InsertSpecification, f); return;
            case UpdateStatement up: Update(up.UpdateSpecification, f); return;
            case DeleteStatement del: Delete(del.DeleteSpecification, f); return;
            case DeclareVariableStatement dv:
                foreach (var d in dv.Declarations)
                {
                    var t = Tr.DataType(d.DataType);
                    f.Vars[d.VariableName.Value] = new Var { Type = t, Value = d.Value == null ? null : Conv.To(t, Eval(d.Value, f)) };
                }
                return;
            case DeclareTableVariableStatement dt:
                {
                    string tn = "@tv" + (++tmpN) + "_" + dt.Body.VariableName.Value.TrimStart('@');
                    CreateTable("temp." + Tr.Q(tn), tn, dt.Body.Definition, f, true);
                    f.Vars[dt.Body.VariableName.Value] = new Var { Table = tn };
                    return;
                }
            case SetVariableStatement sv: SetVar(sv, f); return;
            case IfStatement iff:
                if (Cond(iff.Predicate, f)) Exec(iff.ThenStatement, f);
                else if (iff.ElseStatement != null) Exec(iff.ElseStatement, f);
                return;
            case WhileStatement wh:
                {
                    int guard = 0;
                    while (Cond(wh.Predicate, f))
                    {
                        if (++guard > 10_000_000 || Killed) break;
                        try { Exec(wh.Statement, f); }
                        catch (BreakSignal) { break; }
                        catch (ContinueSignal) { }
                    }
                    return;
                }
            case BeginEndBlockStatement be: ExecList(be.StatementList.Statements, f); return;
            case BreakStatement: throw new BreakSignal();
            case ContinueStatement: throw new ContinueSignal();
            case ReturnStatement rs: throw new ReturnSignal(rs.Expression == null ? null : Eval(rs.Expression, f));
            case TryCatchStatement tc:
                {
                    f.TryDepth++;
                    SqlErr caught = null;
                    try { ExecList(tc.TryStatements.Statements, f); }
                    catch (SqlErr e) when (!e.AbortBatch) { caught = e; }
                    finally { f.TryDepth--; }
                    if (caught != null)
                    {
                        LastError = caught.Number;
                        var saved = f.CaughtError; f.CaughtError = caught;
                        try { ExecList(tc.CatchStatements.Statements, f); }
                        finally { f.CaughtError = saved; }
                    }
                    return;
                }
            case RaiseErrorStatement re: RaiseError(re, f); return;
            case ThrowStatement th:
                if (th.ErrorNumber == null) throw f.CaughtError ?? new SqlErr(10704, "To rethrow an error, a THROW statement must be used inside a CATCH block.", 16);
                throw new SqlErr((int)(Conv.ToLong(Eval(th.ErrorNumber, f)) ?? 50000), Conv.Str(Eval(th.Message, f)), 16, (byte)(Conv.ToLong(Eval(th.State, f)) ?? 1));
            case PrintStatement pr: Out.Message(false, 0, Conv.Str(Eval(pr.Expression, f)) ?? "", 0, 1, f.ProcName ?? ""); return;
            case ExecuteStatement ex: Execute(ex.ExecuteSpecification, f, null); return;
            case BeginTransactionStatement: BeginTran(); return;
            case CommitTransactionStatement: CommitTran(false); return;
            case RollbackTransactionStatement: RollbackTran(); return;
            case SaveTransactionStatement: return;
            case UseStatement use: Use(use.DatabaseName.Value); return;
            case PredicateSetStatement ps:
                if ((ps.Options & SetOptions.NoCount) != 0) NoCount = ps.IsOn;
                return;
            case SetOnOffStatement: return;
            case SetCommandStatement: return;
            case SetTransactionIsolationLevelStatement: return;
            case SetRowCountStatement: return;
            case SetErrorLevelStatement: return;
            case DeclareCursorStatement dc: f.Cursors[dc.Name.Value] = new Cursor { Name = dc.Name.Value, Select = dc.CursorDefinition.Select }; return;
            case OpenCursorStatement oc:
                {
                    var c = GetCursor(oc.Cursor, f);
                    var rs = Query(c.Select.QueryExpression, f);
                    c.Rows = rs.Rows; c.Pos = 0; return;
                }
            case FetchCursorStatement fc:
                {
                    var c = GetCursor(fc.Cursor, f);
                    if (c.Rows == null) throw new SqlErr(16917, "Cursor is not open.", 16);
                    var o = fc.FetchType?.Orientation ?? FetchOrientation.Next;
                    int idx = o switch { FetchOrientation.First => 0, FetchOrientation.Last => c.Rows.Count - 1, FetchOrientation.Prior => c.Pos - 2, _ => c.Pos };
                    if (idx >= 0 && idx < c.Rows.Count)
                    {
                        c.Pos = idx + 1;
                        var row = c.Rows[idx];
                        for (int i = 0; i < fc.IntoVariables.Count && i < row.Length; i++)
                        {
                            var v = f.Get(fc.IntoVariables[i].Name) ?? throw new SqlErr(137, $"Must declare the scalar variable \"{fc.IntoVariables[i].Name}\".", 15);
                            v.Value = Conv.To(v.Type, row[i]);
                        }
                        FetchStatus = 0;
                    }
                    else { c.Pos = c.Rows.Count + 1; FetchStatus = -1; }
                    return;
                }
            case CloseCursorStatement cc: { var c = GetCursor(cc.Cursor, f); c.Rows = null; return; }
            case DeallocateCursorStatement dc2: f.Cursors.Remove(dc2.Cursor.Name.Value); return;
            case CreateProcedureStatement or AlterProcedureStatement or CreateOrAlterProcedureStatement:
                SaveModule(((ProcedureStatementBody)st).ProcedureReference.Name.BaseIdentifier.Value, "P", st, st is CreateProcedureStatement);
                return;
            case CreateFunctionStatement or AlterFunctionStatement or CreateOrAlterFunctionStatement:
                {
                    var fb = (FunctionStatementBody)st;
                    SaveModule(fb.Name.BaseIdentifier.Value, fb.ReturnType is ScalarFunctionReturnType ? "FN" : fb.ReturnType is SelectFunctionReturnType ? "IF" : "TF", st, st is CreateFunctionStatement);
                    return;
                }
            case CreateTriggerStatement: return;
            case DropProcedureStatement dp: DropModules(dp.Objects, dp.IsIfExists, "procedure"); return;
            case DropFunctionStatement df: DropModules(df.Objects, df.IsIfExists, "function"); return;
            case CreateTableStatement ct:
                {
                    string name = ct.SchemaObjectName.BaseIdentifier.Value;
                    bool temp = name.StartsWith("#");
                    CreateTable((temp ? "temp." : "") + Tr.Q(name), name, ct.Definition, f, temp);
                    return;
                }
            case DropTableStatement dt2:
                foreach (var o in dt2.Objects)
                {
                    string n = o.BaseIdentifier.Value; string sqlName = (n.StartsWith("#") ? "temp." : "") + Tr.Q(n);
                    if (!TableExists(n)) { if (dt2.IsIfExists) continue; throw new SqlErr(3701, $"Cannot drop the table '{n}', because it does not exist or you do not have permission.", 11); }
                    Run("DROP TABLE " + sqlName, null);
                    if (!n.StartsWith("#")) Run("DELETE FROM __identity WHERE tbl = $t", new() { ["$t"] = n.ToUpperInvariant() });
                    InvalidateCols();
                }
                return;
            case DropViewStatement dv2:
                foreach (var o in dv2.Objects) Run("DROP VIEW " + (dv2.IsIfExists ? "IF EXISTS " : "") + Tr.Q(o.BaseIdentifier.Value), null);
                InvalidateCols(); return;
            case CreateViewStatement cv:
                {
                    var tr = new Tr(this, f);
                    string q = tr.Query(cv.SelectStatement.QueryExpression, null, out var cols);
                    if (tr.Params.Count > 0) q = Inline(q, tr.Params);
                    string colList = cv.Columns.Count > 0 ? "(" + string.Join(", ", cv.Columns.Select(c => Tr.Q(c.Value))) + ")" : "";
                    Run($"CREATE VIEW {Tr.Q(cv.SchemaObjectName.BaseIdentifier.Value)}{colList} AS {q}", null);
                    InvalidateCols(); return;
                }
            case AlterViewStatement av:
                {
                    Run("DROP VIEW IF EXISTS " + Tr.Q(av.SchemaObjectName.BaseIdentifier.Value), null);
                    var tr = new Tr(this, f);
                    string q = tr.Query(av.SelectStatement.QueryExpression, null, out _);
                    Run($"CREATE VIEW {Tr.Q(av.SchemaObjectName.BaseIdentifier.Value)} AS {q}", null);
                    InvalidateCols(); return;
                }
            case CreateIndexStatement ci:
                {
                    string tbl = ci.OnName.BaseIdentifier.Value;
                    string cols = string.Join(", ", ci.Columns.Select(c => Tr.Q(c.Column.MultiPartIdentifier.Identifiers[^1].Value)));
                    Run($"CREATE {(ci.Unique ? "UNIQUE " : "")}INDEX IF NOT EXISTS {Tr.Q(tbl + "_" + ci.Name.Value)} ON {(tbl.StartsWith("#") ? "temp." : "")}{Tr.Q(tbl)} ({cols})", null);
                    return;
                }
            case DropIndexStatement: return;
            case AlterTableAddTableElementStatement at: AlterAdd(at, f); return;
            case AlterTableDropTableElementStatement ad:
                foreach (var el in ad.AlterTableDropTableElements)
                    if (el.TableElementType == TableElementType.Column)
                    { Run($"ALTER TABLE {Tr.Q(ad.SchemaObjectName.BaseIdentifier.Value)} DROP COLUMN {Tr.Q(el.Name.Value)}", null); InvalidateCols(); }
                return;
            case AlterTableAlterColumnStatement ac: AlterColumn(ac, f); return;
            case AlterTableConstraintModificationStatement: return;
            case AlterTableStatement: return;
            case TruncateTableStatement tt:
                {
                    string tn = tt.TableName.BaseIdentifier.Value;
                    Run("DELETE FROM " + (tn.StartsWith("#") ? "temp." : "") + Tr.Q(tn), null);
                    if (!tn.StartsWith("#")) { EnsureMeta(); Run("UPDATE __identity SET cur = seed - incr WHERE tbl = $t", new() { ["$t"] = tn.ToUpperInvariant() }); }
                    return;
                }
            case GrantStatement or DenyStatement or RevokeStatement: return;
            case WaitForStatement: return;
            case CheckpointStatement: return;
            case DbccStatement: Out.Message(false, 2528, "DBCC execution completed. If DBCC printed error messages, contact your system administrator.", 10); return;
            case LabelStatement: return;
        }
        if (ServerStatement(st, f)) return;
        Console.Error.WriteLine("[sql] statement ignored: " + st.GetType().Name);
    }

    public int FetchStatus = -1;

    Cursor GetCursor(CursorId id, Frame f)
    {
        string n = id.Name.Value;
        return f.Cursors.TryGetValue(n, out var c) ? c : throw new SqlErr(16916, $"A cursor with the name '{n}' does not exist.", 16);
    }

    void SetVar(SetVariableStatement sv, Frame f)
    {
        var v = f.Get(sv.Variable.Name) ?? throw new SqlErr(137, $"Must declare the scalar variable \"{sv.Variable.Name}\".", 15);
        if (sv.CursorDefinition != null) { f.Cursors[sv.Variable.Name] = new Cursor { Name = sv.Variable.Name, Select = sv.CursorDefinition.Select }; return; }
        object val = Eval(sv.Expression, f);
        switch (sv.AssignmentKind)
        {
            case AssignmentKind.AddEquals: val = Eval1("SELECT tsql_add(@a, @b)", v.Value, val); break;
            case AssignmentKind.SubtractEquals: val = Eval1("SELECT @a - @b", v.Value, val); break;
            case AssignmentKind.MultiplyEquals: val = Eval1("SELECT @a * @b", v.Value, val); break;
            case AssignmentKind.DivideEquals: val = Eval1("SELECT tsql_div(@a, @b)", v.Value, val); break;
        }
        v.Value = Conv.To(v.Type, val);
    }

    object Eval1(string sql, object a, object b) => Scalar(sql, new() { ["@a"] = a, ["@b"] = b });

    void RaiseError(RaiseErrorStatement re, Frame f)
    {
        object first = Eval(re.FirstParameter, f);
        int sev = (int)(Conv.ToLong(Eval(re.SecondParameter, f)) ?? 16);
        int state = (int)(Conv.ToLong(Eval(re.ThirdParameter, f)) ?? 1);
        int number = 50000; string msg;
        if (first is long l) { number = (int)l; msg = Server.MessageText(number) ?? $"Error {number}"; }
        else msg = Conv.Str(first) ?? "";
        var args = re.OptionalParameters.Select(p => Eval(p, f)).ToList();
        msg = FormatMessage(msg, args);
        var err = new SqlErr(number, msg, (byte)Math.Min(25, Math.Max(0, sev)), (byte)Math.Max(0, state));
        if (sev <= 10) { Out.Message(false, number, msg, (byte)sev, (byte)state, f.ProcName ?? ""); return; }
        throw err;
    }

    static string FormatMessage(string msg, List<object> args)
    {
        int ai = 0;
        return Regex.Replace(msg, @"%[-+ 0#]*(\d+|\*)?(\.\d+)?(h|l)?([disuxXoc%])", m =>
        {
            if (m.Groups[4].Value == "%") return "%";
            var a = ai < args.Count ? args[ai++] : null;
            return Conv.Str(a) ?? "(null)";
        });
    }

    // ---------------- evaluation helpers ----------------
    public object Eval(ScalarExpression e, Frame f)
    {
        if (e == null) return null;
        switch (e)
        {
            case IntegerLiteral il: return long.Parse(il.Value);
            case StringLiteral sl: return sl.Value;
            case IdentifierLiteral idl: return idl.Value;
            case NullLiteral: return null;
            case VariableReference vr: return (f.Get(vr.Name) ?? throw new SqlErr(137, $"Must declare the scalar variable \"{vr.Name}\".", 15)).Value;
        }
        var tr = new Tr(this, f);
        string x = tr.E(e, null);
        return Scalar("SELECT " + x, tr.Params, f);
    }

    public bool Cond(BooleanExpression b, Frame f)
    {
        var tr = new Tr(this, f);
        string x = tr.B(b, null);
        var v = Scalar("SELECT CASE WHEN " + x + " THEN 1 ELSE 0 END", tr.Params, f);
        return v is long l && l == 1;
    }

    public object Scalar(string sql, Dictionary<string, object> ps, Frame f = null)
    {
        using var cmd = Cmd(sql, ps);
        var saved = CurFrame; if (f != null) CurFrame = f;
        try
        {
            using var r = cmd.ExecuteReader();
            if (!r.Read()) return null;
            var v = r.GetValue(0);
            return v is DBNull ? null : v;
        }
        catch (SqliteException ex) { throw Map(ex, sql); }
        finally { CurFrame = saved; }
    }

    static readonly bool Trace = Environment.GetEnvironmentVariable("SQLSTANDIN_TRACE") == "1";

    public SqliteCommand Cmd(string sql, Dictionary<string, object> ps)
    {
        var c = DbConn.CreateCommand();
        c.CommandText = sql;
        if (Trace) Console.Error.WriteLine("[trace] " + sql);
        c.CommandTimeout = 120;
        if (ps != null) foreach (var kv in ps) c.Parameters.AddWithValue(kv.Key, kv.Value ?? DBNull.Value);
        return c;
    }

    public int Run(string sql, Dictionary<string, object> ps, Frame f = null)
    {
        EnsureTran();
        using var cmd = Cmd(sql, ps);
        var saved = CurFrame; if (f != null) CurFrame = f;
        try { return cmd.ExecuteNonQuery(); }
        catch (SqliteException ex) { throw Map(ex, sql); }
        finally { CurFrame = saved; }
    }

    static string Inline(string sql, Dictionary<string, object> ps)
    {
        foreach (var kv in ps.OrderByDescending(k => k.Key.Length))
            sql = sql.Replace(kv.Key, kv.Value switch { null => "NULL", string s => "'" + s.Replace("'", "''") + "'", double d => d.ToString("R", System.Globalization.CultureInfo.InvariantCulture), _ => Conv.Str(kv.Value) });
        return sql;
    }

    public static SqlErr Map(SqliteException ex, string sql)
    {
        string m = ex.Message;
        var em = Regex.Match(m, @"#ERR#(\d+)#(\d+)#(.*?)'?\.?$", RegexOptions.Singleline);
        if (em.Success)
        {
            var raw = m[(m.IndexOf("#ERR#") + 5)..];
            var parts = raw.Split('#', 3);
            string msg = parts[2]; if (msg.EndsWith("'.")) msg = msg[..^2];
            return new SqlErr(int.Parse(parts[0]), msg, byte.Parse(parts[1]));
        }
        Console.Error.WriteLine($"[sqlite] {m} in: {Trunc(sql)}");
        Match x;
        if ((x = Regex.Match(m, @"no such table: (?:\w+\.)?([^\s']+)")).Success) return new SqlErr(208, $"Invalid object name '{x.Groups[1].Value}'.", 16);
        if ((x = Regex.Match(m, @"no such column: ([^\s']+)")).Success) return new SqlErr(207, $"Invalid column name '{x.Groups[1].Value.Split('.').Last().Trim('"')}'.", 16);
        if ((x = Regex.Match(m, @"UNIQUE constraint failed: (\w+)\.(\w+)")).Success) return new SqlErr(2627, $"Violation of PRIMARY KEY constraint 'PK_{x.Groups[1].Value}'. Cannot insert duplicate key in object 'dbo.{x.Groups[1].Value}'.", 14);
        if ((x = Regex.Match(m, @"NOT NULL constraint failed: (\w+)\.(\w+)")).Success) return new SqlErr(515, $"Cannot insert the value NULL into column '{x.Groups[2].Value}', table '{x.Groups[1].Value}'; column does not allow nulls. INSERT fails.", 16);
        if ((x = Regex.Match(m, @"(?:table|view|index) ""?(\S+?)""? already exists")).Success) return new SqlErr(2714, $"There is already an object named '{x.Groups[1].Value}' in the database.", 16);
        if (m.Contains("database is locked") || m.Contains("busy")) return new SqlErr(1205, "Transaction was deadlocked on lock resources with another process and has been chosen as the deadlock victim. Rerun the transaction.", 13);
        if (m.Contains("syntax error")) return new SqlErr(102, "Incorrect syntax: " + m, 15);
        var plain = Regex.Match(m, @"^SQLite Error \d+: '(.*)'\.?$", RegexOptions.Singleline);
        return new SqlErr(50000, plain.Success ? plain.Groups[1].Value : m, 16);
    }

    public object Global(string name, Frame f) => name.ToUpperInvariant() switch
    {
        "@@ROWCOUNT" => RowCount,
        "@@IDENTITY" => Identity,
        "@@ERROR" => LastError,
        "@@TRANCOUNT" => (long)TranCount,
        "@@SPID" => (long)Spid,
        "@@VERSION" => Server.VersionText,
        "@@SERVERNAME" => Server.ServerName,
        "@@SERVICENAME" => Server.Instance,
        "@@FETCH_STATUS" => (long)FetchStatus,
        "@@LANGUAGE" => "us_english",
        "@@MAX_CONNECTIONS" => 32767L,
        "@@NESTLEVEL" => f.InProc ? 1L : 0L,
        "@@PROCID" => 0L,
        "@@DATEFIRST" => 7L,
        "@@OPTIONS" => 5496L,
        "@@MICROSOFTVERSION" => 0x0F0007D0L,
        _ => throw new SqlErr(137, $"Must declare the scalar variable \"{name}\".", 15)
    };

    // ---------------- queries ----------------
    public ResultSet Query(QueryExpression q, Frame f)
    {
        var tr = new Tr(this, f);
        string sql = tr.Query(q, null, out var cols);
        return ReadResult(sql, tr.Params, cols, f);
    }

    public ResultSet ReadResult(string sql, Dictionary<string, object> ps, List<OutCol> cols, Frame f)
    {
        var rs = new ResultSet();
        using var cmd = Cmd(sql, ps);
        var saved = CurFrame; CurFrame = f;
        try
        {
            using var r = cmd.ExecuteReader();
            int n = r.FieldCount;
            string[] decl = new string[n];
            while (r.Read())
            {
                var row = new object[n];
                for (int i = 0; i < n; i++) { var v = r.GetValue(i); row[i] = v is DBNull ? null : v; }
                if (rs.Rows.Count == 0) for (int i = 0; i < n; i++) { try { decl[i] = r.GetDataTypeName(i); } catch { } }
                rs.Rows.Add(row);
            }
            if (rs.Rows.Count == 0) for (int i = 0; i < n; i++) { try { decl[i] = r.GetDataTypeName(i); } catch { } }
            for (int i = 0; i < n; i++)
            {
                var oc = cols != null && i < cols.Count ? cols[i] : null;
                rs.Names.Add(oc?.Name ?? r.GetName(i));
                var t = oc?.T;
                if (t == null && decl[i] != null && decl[i] is not ("INTEGER" or "TEXT" or "REAL" or "BLOB" or "")) t = TypeInfo.Parse(decl[i]);
                t ??= InferType(rs.Rows, i);
                rs.Types.Add(t);
            }
        }
        catch (SqliteException ex) { throw Map(ex, sql); }
        finally { CurFrame = saved; }
        return rs;
    }

    static TypeInfo InferType(List<object[]> rows, int i)
    {
        TypeInfo t = null;
        foreach (var r in rows)
        {
            var v = r[i]; if (v == null) continue;
            var vt = TypeInfo.OfValue(v);
            if (t == null || (vt.T == SqlT.BigInt && t.T == SqlT.Int) || (vt.T == SqlT.Float && t.T is SqlT.Int or SqlT.BigInt)) t = vt;
            else if (vt.T != t.T && !(vt.IsNumeric && t.IsNumeric)) return TypeInfo.NVarChar;
        }
        return t ?? TypeInfo.Int;
    }

    void Select(SelectStatement sel, Frame f)
    {
        var qe = sel.QueryExpression;
        var qs = qe as QuerySpecification;
        if (qs != null && qs.SelectElements.Any(e => e is SelectSetVariable))
        {
            var sets = qs.SelectElements.OfType<SelectSetVariable>().ToList();
            var names = new HashSet<string>(sets.Select(x => x.Variable.Name), StringComparer.OrdinalIgnoreCase);
            var refs = new VarRefs(); foreach (var x in sets) x.Expression.Accept(refs);
            if (!refs.Names.Overlaps(names) && sets.All(x => x.AssignmentKind == AssignmentKind.Equals))
            {
                // plain assignment: the values of the last row (after ORDER BY / TOP) are kept
                var tr0 = new Tr(this, f) { AssignAsColumns = true };
                string sql0 = tr0.Query(qe, null, out _);
                var rs0 = ReadResult(sql0, tr0.Params, null, f);
                if (rs0.Rows.Count > 0)
                {
                    var last = rs0.Rows[^1];
                    for (int i = 0; i < sets.Count; i++) { var v = f.Get(sets[i].Variable.Name); v.Value = Conv.To(v.Type, last[i]); }
                }
                RowCount = rs0.Rows.Count;
                return;
            }
            var tr = new Tr(this, f) { AssignMode = true };
            string sql = tr.Query(qe, null, out _);
            using var cmd = Cmd(sql, tr.Params);
            var saved = CurFrame; CurFrame = f;
            long n = 0;
            try { using var r = cmd.ExecuteReader(); while (r.Read()) n++; }
            catch (SqliteException ex) { throw Map(ex, sql); }
            finally { CurFrame = saved; }
            RowCount = n;
            return;
        }
        if (sel.Into != null)
        {
            var tr = new Tr(this, f);
            string sql = tr.Query(qe, null, out var cols);
            string name = sel.Into.BaseIdentifier.Value; bool temp = name.StartsWith("#");
            string tbl = (temp ? "temp." : "") + Tr.Q(name);
            var defs = new List<string>(); var seen = new HashSet<string>(StringComparer.OrdinalIgnoreCase);
            for (int i = 0; i < cols.Count; i++)
            {
                string cn = string.IsNullOrEmpty(cols[i].Name) || !seen.Add(cols[i].Name) ? "Column" + i : cols[i].Name;
                var t = cols[i].T;
                defs.Add(Tr.Q(cn) + " " + (t?.ToString() ?? "") + (t != null && t.IsString ? " COLLATE TSQL" : ""));
            }
            Run($"CREATE {(temp ? "TEMP " : "")}TABLE {Tr.Q(name)} ({string.Join(", ", defs)})", null);
            InvalidateCols();
            long n = Run($"INSERT INTO {tbl} {sql}", tr.Params, f);
            RowCount = n; Done(f, 0xC1, n);
            return;
        }
        ResultSet rs;
        if (sel.WithCtesAndXmlNamespaces != null)
        {
            var trw = new Tr(this, f);
            string with = trw.With(sel.WithCtesAndXmlNamespaces);
            string q = trw.Query(qe, null, out var wcols);
            rs = ReadResult(with + q, trw.Params, wcols, f);
        }
        else rs = Query(qe, f);
        RowCount = rs.Rows.Count;
        if (f.Capture != null) { f.Capture.Add(rs); return; }
        Out.ResultSet(rs);
        Done(f, 0xC1, rs.Rows.Count);
    }

    // ---------------- data changes ----------------
    (string sql, string name, List<(string Name, TypeInfo T)> cols) Target(TableReference t, Frame f)
    {
        switch (t)
        {
            case NamedTableReference n:
                {
                    string name = n.SchemaObject.BaseIdentifier.Value;
                    if (SysView(n.SchemaObject.SchemaIdentifier?.Value, name) is string sv && !TableExists(name)) throw new SqlErr(259, "Ad hoc updates to system catalogs are not allowed.", 16);
                    string db = n.SchemaObject.DatabaseIdentifier?.Value;
                    string sql = name.StartsWith("#") ? "temp." + Tr.Q(name) : (db != null && !db.Equals(Db, StringComparison.OrdinalIgnoreCase) ? AttachDb(db) + "." + Tr.Q(name) : Tr.Q(name));
                    var cols = TableCols(sql);
                    if (cols.Count == 0) throw new SqlErr(208, $"Invalid object name '{name}'.", 16);
                    return (sql, name, cols);
                }
            case VariableTableReference v:
                {
                    var tv = f.Get(v.Variable.Name);
                    if (tv?.Table == null) throw new SqlErr(1087, $"Must declare the table variable \"{v.Variable.Name}\".", 15);
                    string sql = "temp." + Tr.Q(tv.Table);
                    return (sql, tv.Table, TableCols(sql));
                }
        }
        throw new SqlErr(102, "Unsupported target " + t.GetType().Name, 15);
    }

    static bool NeedsConv(TypeInfo t) => t != null && !t.IsString && !t.IsBinary;

    void Insert(InsertSpecification ins, Frame f)
    {
        var (tbl, name, cols) = Target(ins.Target, f);
        var ident = IdentityCol(name);
        List<(string Name, TypeInfo T)> target;
        if (ins.Columns.Count > 0)
            target = ins.Columns.Select(c =>
            {
                var cn = c.MultiPartIdentifier.Identifiers[^1].Value;
                var col = cols.FirstOrDefault(x => x.Name.Equals(cn, StringComparison.OrdinalIgnoreCase));
                if (col.Name == null) throw new SqlErr(207, $"Invalid column name '{cn}'.", 16);
                return col;
            }).ToList();
        else target = cols.Where(c => ident == null || !c.Name.Equals(ident, StringComparison.OrdinalIgnoreCase)).ToList();
        string colList = "(" + string.Join(", ", target.Select(c => Tr.Q(c.Name))) + ")";
        var tr = new Tr(this, f);
        string sql;
        switch (ins.InsertSource)
        {
            case ValuesInsertSource vs when vs.IsDefaultValues: sql = $"INSERT INTO {tbl} DEFAULT VALUES"; break;
            case ValuesInsertSource vs:
                {
                    var rows = new List<string>();
                    foreach (var rv in vs.RowValues)
                    {
                        if (rv.ColumnValues.Count != target.Count) throw new SqlErr(110, "There are fewer columns in the INSERT statement than values specified in the VALUES clause. The number of values in the VALUES clause must match the number of columns specified in the INSERT statement.", 15);
                        var vals = new List<string>();
                        for (int i = 0; i < target.Count; i++)
                        {
                            var ve = rv.ColumnValues[i];
                            if (ve is DefaultLiteral) { vals.Add(DefaultExpr(name, target[i].Name)); continue; }
                            string x = tr.E(ve, null);
                            vals.Add(NeedsConv(target[i].T) ? $"tsql_convert('{target[i].T}', {x}, -1)" : x);
                        }
                        rows.Add("(" + string.Join(", ", vals) + ")");
                    }
                    sql = $"INSERT INTO {tbl} {colList} VALUES {string.Join(", ", rows)}";
                    break;
                }
            case SelectInsertSource ss:
                {
                    string q = tr.Query(ss.Select, null, out var qcols);
                    if (qcols.Count != target.Count) throw new SqlErr(120, "The select list for the INSERT statement contains fewer items than the insert list. The number of SELECT values must match the number of INSERT columns.", 15);
                    var sel = new List<string>();
                    for (int i = 0; i < target.Count; i++)
                    {
                        string c = $"_s.\"_c{i}\"";
                        sel.Add(NeedsConv(target[i].T) ? $"tsql_convert('{target[i].T}', {c}, -1)" : c);
                    }
                    string cte = $"WITH _s({string.Join(", ", Enumerable.Range(0, target.Count).Select(i => $"\"_c{i}\""))}) AS ({q}) ";
                    sql = $"{cte}INSERT INTO {tbl} {colList} SELECT {string.Join(", ", sel)} FROM _s";
                    break;
                }
            case ExecuteInsertSource es:
                {
                    var cap = new List<ResultSet>();
                    Execute(es.Execute, f, cap);
                    long total = 0;
                    foreach (var rs in cap)
                        foreach (var row in rs.Rows)
                        {
                            var ps = new Dictionary<string, object>();
                            var vals = new List<string>();
                            for (int i = 0; i < target.Count && i < row.Length; i++) { ps["@v" + i] = row[i]; vals.Add(NeedsConv(target[i].T) ? $"tsql_convert('{target[i].T}', @v{i}, -1)" : "@v" + i); }
                            total += Run($"INSERT INTO {tbl} {colList} VALUES ({string.Join(", ", vals)})", ps, f);
                        }
                    AfterInsert(tbl, name, ident, total, f);
                    return;
                }
            default: throw new SqlErr(102, "Unsupported INSERT source", 15);
        }
        long n = Run(sql, tr.Params, f);
        AfterInsert(tbl, name, ident, n, f);
    }

    void AfterInsert(string tbl, string name, string ident, long n, Frame f)
    {
        RowCount = n;
        if (ident != null && n > 0)
        {
            var id = Scalar($"SELECT {Tr.Q(ident)} FROM {tbl} WHERE rowid = last_insert_rowid()", null);
            Identity = id; ScopeIdentity = id;
        }
        Done(f, 0xC3, n);
    }

    string DefaultExpr(string table, string col)
    {
        var d = Scalar($"SELECT dflt_value FROM pragma_table_info('{table.Replace("'", "''")}') WHERE name = '{col.Replace("'", "''")}' COLLATE NOCASE", null);
        return d == null ? "NULL" : Conv.Str(d);
    }

    /// <summary>UPDATE/DELETE name a FROM alias as their target: the alias' table is the target.</summary>
    static TableReference AliasTarget(TableReference target, FromClause from)
    {
        if (from == null || target is not NamedTableReference nt || nt.SchemaObject.SchemaIdentifier != null) return target;
        string n = nt.SchemaObject.BaseIdentifier.Value;
        IEnumerable<TableReference> Walk(TableReference t) => t switch
        {
            QualifiedJoin q => Walk(q.FirstTableReference).Concat(Walk(q.SecondTableReference)),
            UnqualifiedJoin u => Walk(u.FirstTableReference).Concat(Walk(u.SecondTableReference)),
            JoinParenthesisTableReference jp => Walk(jp.Join),
            _ => new[] { t }
        };
        foreach (var t in from.TableReferences.SelectMany(Walk))
            if (t is NamedTableReference x && x.Alias != null && x.Alias.Value.Equals(n, StringComparison.OrdinalIgnoreCase)) return x;
        return target;
    }

    void Update(UpdateSpecification up, Frame f)
    {
        var aliasTarget = AliasTarget(up.Target, up.FromClause);
        var (tbl, name, cols) = Target(aliasTarget, f);
        var tr = new Tr(this, f);
        var sc = new Scope();
        string targetAlias = null;
        string fromSql = null;
        if (up.FromClause != null)
        {
            var parts = up.FromClause.TableReferences.Select(t => TrTableRef(tr, t, sc)).ToList();
            fromSql = string.Join(", ", parts);
            var tname = up.Target is NamedTableReference nt ? nt.SchemaObject.BaseIdentifier.Value : name;
            var src = sc.Srcs.FirstOrDefault(s => s.Alias != null && s.Alias.Equals(tname, StringComparison.OrdinalIgnoreCase))
                ?? sc.Srcs.FirstOrDefault(s => s.Table != null && s.Table.Equals(tname, StringComparison.OrdinalIgnoreCase));
            if (src == null)
            {
                // target not named in FROM: it joins the FROM as itself
                var s = new Src { Alias = tname, Table = tname, Sql = tbl, Cols = cols };
                sc.Srcs.Insert(0, s);
                fromSql = tbl + " AS " + Tr.Q(tname) + ", " + fromSql;
                src = s;
            }
            targetAlias = src.Alias;
        }
        else sc.Srcs.Add(new Src { Alias = name, Table = name, Sql = tbl, Cols = cols });

        var sets = new List<(string col, string expr)>();
        var varSets = new List<(Var v, string col, string expr)>();
        foreach (var c in up.SetClauses)
        {
            if (c is not AssignmentSetClause a) continue;
            string x = a.NewValue == null ? null : tr.E(a.NewValue, sc);
            string colName = a.Column?.MultiPartIdentifier.Identifiers[^1].Value;
            if (colName != null)
            {
                var col = cols.FirstOrDefault(k => k.Name.Equals(colName, StringComparison.OrdinalIgnoreCase));
                if (col.Name == null) throw new SqlErr(207, $"Invalid column name '{colName}'.", 16);
                if (a.AssignmentKind == AssignmentKind.AddEquals) x = $"tsql_add({Tr.Q(col.Name)}, {x})";
                else if (a.AssignmentKind == AssignmentKind.SubtractEquals) x = $"({Tr.Q(col.Name)} - {x})";
                if (NeedsConv(col.T)) x = $"tsql_convert('{col.T}', {x}, -1)";
                sets.Add((col.Name, x));
            }
            if (a.Variable != null)
            {
                var v = f.Get(a.Variable.Name) ?? throw new SqlErr(137, $"Must declare the scalar variable \"{a.Variable.Name}\".", 15);
                varSets.Add((v, colName, x));
            }
        }
        string where = up.WhereClause?.SearchCondition != null ? tr.B(up.WhereClause.SearchCondition, sc) : null;
        string sql;
        if (fromSql == null)
        {
            sql = $"UPDATE {tbl} SET " + string.Join(", ", sets.Select(s => Tr.Q(s.col) + " = " + s.expr)) + (where != null ? " WHERE " + where : "");
            if (varSets.Count > 0)
            {
                // T-SQL "SET @v = col = expr": remember the rows, update, then read the new value
                var rid = Scalar($"SELECT max(rowid) FROM {tbl}" + (where != null ? " WHERE " + where : ""), tr.Params, f);
                long n0 = sets.Count > 0 ? Run(sql, tr.Params, f) : (rid == null ? 0 : 1);
                foreach (var (v, col, expr) in varSets)
                    if (rid != null) v.Value = Conv.To(v.Type, Scalar($"SELECT {(col != null ? Tr.Q(col) : expr)} FROM {tbl} WHERE rowid = {rid}", tr.Params, f));
                RowCount = n0; Done(f, 0xC5, n0); return;
            }
        }
        else
        {
            var inner = new StringBuilder($"SELECT {Tr.Q(targetAlias)}.rowid AS __rid");
            for (int i = 0; i < sets.Count; i++) inner.Append($", {sets[i].expr} AS __v{i}");
            inner.Append(" FROM " + fromSql);
            if (where != null) inner.Append(" WHERE " + where);
            sql = $"UPDATE {tbl} SET " + string.Join(", ", sets.Select((s, i) => $"{Tr.Q(s.col)} = (SELECT __v{i} FROM __x WHERE __x.__rid = {tbl}.rowid LIMIT 1)"))
                + $" WHERE rowid IN (SELECT __rid FROM __x)";
            sql = $"WITH __x AS ({inner}) " + sql;
        }
        long n = Run(sql, tr.Params, f);
        RowCount = n; Done(f, 0xC5, n);
    }

    string TrTableRef(Tr tr, TableReference t, Scope sc)
    {
        // reuse the translator's FROM handling through a one-table query
        return tr.FromItem(t, sc);
    }

    void Delete(DeleteSpecification del, Frame f)
    {
        var (tbl, name, cols) = Target(AliasTarget(del.Target, del.FromClause), f);
        var tr = new Tr(this, f);
        var sc = new Scope();
        string sql;
        if (del.FromClause != null)
        {
            string fromSql = string.Join(", ", del.FromClause.TableReferences.Select(t => tr.FromItem(t, sc)));
            var tname = del.Target is NamedTableReference nt ? nt.SchemaObject.BaseIdentifier.Value : name;
            var src = sc.Srcs.FirstOrDefault(s => s.Alias != null && s.Alias.Equals(tname, StringComparison.OrdinalIgnoreCase))
                ?? sc.Srcs.FirstOrDefault(s => s.Table != null && s.Table.Equals(tname, StringComparison.OrdinalIgnoreCase));
            string alias = src?.Alias;
            if (src == null) { fromSql = tbl + " AS " + Tr.Q(tname) + ", " + fromSql; alias = tname; sc.Srcs.Insert(0, new Src { Alias = tname, Table = tname, Sql = tbl, Cols = cols }); }
            string where = del.WhereClause?.SearchCondition != null ? " WHERE " + tr.B(del.WhereClause.SearchCondition, sc) : "";
            sql = $"DELETE FROM {tbl} WHERE rowid IN (SELECT {Tr.Q(alias)}.rowid FROM {fromSql}{where})";
        }
        else
        {
            sc.Srcs.Add(new Src { Alias = name, Table = name, Sql = tbl, Cols = cols });
            sql = $"DELETE FROM {tbl}" + (del.WhereClause?.SearchCondition != null ? " WHERE " + tr.B(del.WhereClause.SearchCondition, sc) : "");
        }
        long n = Run(sql, tr.Params, f);
        RowCount = n; Done(f, 0xC4, n);
    }

    // ---------------- transactions ----------------
    // A transaction takes SQLite's write lock at its first change (reads before it take no lock).
    bool tranPending;

    public void BeginTran()
    {
        TranCount++;
        if (TranCount == 1) { tranPending = true; tranConn = null; TranId = Server.NextTranId(); }
    }

    void EnsureTran()
    {
        if (!tranPending || TranCount == 0) return;
        var conn = DbConn;
        using var c = conn.CreateCommand(); c.CommandText = "BEGIN IMMEDIATE"; c.CommandTimeout = 120;
        try { c.ExecuteNonQuery(); } catch (SqliteException ex) { throw Map(ex, "BEGIN"); }
        tranConn = conn; tranPending = false;
    }

    public void CommitTran(bool all)
    {
        if (TranCount == 0) { if (!all) throw new SqlErr(3902, "The COMMIT TRANSACTION request has no corresponding BEGIN TRANSACTION.", 16); return; }
        TranCount = all ? 0 : TranCount - 1;
        if (TranCount == 0) tranPending = false;
        if (TranCount == 0 && tranConn != null)
        {
            try { using var c = tranConn.CreateCommand(); c.CommandText = "COMMIT"; c.ExecuteNonQuery(); }
            catch (SqliteException ex) { throw Map(ex, "COMMIT"); }
            finally { tranConn = null; }
        }
    }

    public void RollbackTran()
    {
        if (TranCount == 0) throw new SqlErr(3903, "The ROLLBACK TRANSACTION request has no corresponding BEGIN TRANSACTION.", 16);
        TranCount = 0; tranPending = false;
        if (tranConn != null)
        {
            try { using var c = tranConn.CreateCommand(); c.CommandText = "ROLLBACK"; c.ExecuteNonQuery(); } catch (SqliteException) { }
            tranConn = null;
        }
    }

    public void Use(string db)
    {
        var info = Server.FindDb(db) ?? throw new SqlErr(911, $"Database '{db}' does not exist. Make sure that the name is entered correctly.", 16);
        if (info.State != "ONLINE") throw new SqlErr(942, $"Database '{info.Name}' cannot be opened because it is offline.", 14);
        if (Server.SingleUserTaken(info, this)) throw new SqlErr(924, $"Database '{info.Name}' is already open and can only have one user at a time.", 14);
        if (!Server.HasDbAccess(Login, info)) throw new SqlErr(916, $"The server principal \"{Login}\" is not able to access the database \"{info.Name}\" under the current security context.", 14);
        GetConn(info.Name);
        string old = Db; Db = info.Name;
        Out.EnvChange(1, info.Name, old);
        Out.Message(false, 5701, $"Changed database context to '{info.Name}'.", 0, 1);
    }

    // ---------------- EXEC ----------------
    public sealed class Arg { public string Name; public object Value; public bool Output; public bool IsDefault; public object OutValue; public Var OutVar; }

    void Execute(ExecuteSpecification spec, Frame f, List<ResultSet> capture)
    {
        switch (spec.ExecutableEntity)
        {
            case ExecutableStringList sl:
                {
                    var sb = new StringBuilder();
                    foreach (var s in sl.Strings) sb.Append(Conv.Str(Eval(s, f)));
                    var inner = new Frame { InProc = f.InProc, ProcName = f.ProcName, Capture = capture ?? f.Capture };
                    ExecInner(sb.ToString(), inner);
                    return;
                }
            case ExecutableProcedureReference pr:
                {
                    SchemaObjectName name;
                    if (pr.ProcedureReference.ProcedureVariable != null)
                        name = ProcName(Conv.Str(Eval(pr.ProcedureReference.ProcedureVariable, f)));
                    else name = pr.ProcedureReference.ProcedureReference.Name;
                    var args = new List<Arg>();
                    foreach (var p in pr.Parameters)
                    {
                        var a = new Arg { Name = p.Variable?.Name, Output = p.IsOutput };
                        if (p.ParameterValue is DefaultLiteral) a.IsDefault = true;
                        else if (p.ParameterValue is ColumnReferenceExpression cr && cr.MultiPartIdentifier?.Identifiers.Count == 1) a.Value = cr.MultiPartIdentifier.Identifiers[0].Value;
                        else a.Value = Eval(p.ParameterValue, f);
                        if (p.IsOutput && p.ParameterValue is VariableReference vr) a.OutVar = f.Get(vr.Name);
                        args.Add(a);
                    }
                    var inner = new Frame { Capture = capture ?? f.Capture };
                    int status = ExecProcedure(name, args, inner, false, f);
                    foreach (var a in args) if (a.OutVar != null) a.OutVar.Value = Conv.To(a.OutVar.Type, a.OutValue);
                    if (spec.Variable != null) { var rv = f.Get(spec.Variable.Name); if (rv != null) rv.Value = (long)status; }
                    return;
                }
        }
    }

    /// <summary>Runs a stored procedure (user or system); returns its status.</summary>
    public int ExecProcedure(SchemaObjectName so, List<Arg> args, Frame frame, bool rpc, Frame caller = null)
    {
        string name = so.BaseIdentifier.Value;
        string db = so.DatabaseIdentifier?.Value;
        string savedDb = null;
        if (db != null && !db.Equals(Db, StringComparison.OrdinalIgnoreCase) && Server.FindDb(db) != null && !name.StartsWith("sp_", StringComparison.OrdinalIgnoreCase))
        { savedDb = Db; Db = Server.FindDb(db).Name; }
        try
        {
            if (name.StartsWith("sp_", StringComparison.OrdinalIgnoreCase) || name.StartsWith("xp_", StringComparison.OrdinalIgnoreCase))
            {
                if (name.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase)) return SpExecuteSql(args, frame, caller);
                var r = SystemProc(name, args, frame);
                if (r != null) return r.Value;
            }
            var mod = GetModule(name);
            if (mod == null) throw new SqlErr(2812, $"Could not find stored procedure '{name}'.", 16);
            if (mod is FunctionStatementBody fb)
            {
                var val = CallFunctionBody(fb, args.Select(a => a.Value).ToList());
                if (rpc && fb.ReturnType is ScalarFunctionReturnType srt)
                {
                    var rs = new ResultSet(); rs.Names.Add(""); rs.Types.Add(Tr.DataType(srt.DataType)); rs.Rows.Add(new[] { val });
                    Out.ResultSet(rs); Out.Done(0xFF, 0x11, 0xC1, 1);
                }
                return val is long l ? (int)l : 0;
            }
            var pb = (ProcedureStatementBody)mod;
            if (procDepth >= 32) throw new SqlErr(217, "Maximum stored procedure, function, trigger, or view nesting level exceeded (limit 32).", 16);
            procDepth++;
            try { return RunProcedure(pb, name, args, frame); }
            finally { procDepth--; }
        }
        finally { if (savedDb != null) Db = savedDb; }
    }

    int procDepth;

    int RunProcedure(ProcedureStatementBody pb, string name, List<Arg> args, Frame frame)
    {
        {
            var f = frame;
            f.ProcName = name; f.InProc = true;
            BindParams(pb.Parameters, args, f, name, true);
            object ret = null;
            bool savedNoCount = NoCount;
            try { ExecModule(pb, pb.StatementList?.Statements ?? new List<TSqlStatement>(), f); }
            catch (ReturnSignal rsig) { ret = rsig.Value; }
            finally { NoCount = savedNoCount; }
            for (int i = 0; i < args.Count; i++)
                if (args[i].Output)
                {
                    var pn = args[i].Name ?? (i < pb.Parameters.Count ? pb.Parameters[i].VariableName.Value : null);
                    if (pn != null) args[i].OutValue = f.Get(pn)?.Value;
                }
            return ret == null ? 0 : (int)(Conv.ToLong(ret) ?? 0);
        }
    }

    int SpExecuteSql(List<Arg> args, Frame frame, Frame caller)
    {
        string sql = Conv.Str(args.Count > 0 ? args[0].Value : "");
        string decl = args.Count > 1 ? Conv.Str(args[1].Value) : null;
        var f = new Frame { InProc = true, Capture = frame.Capture };
        var declared = ParseParamDecl(decl);
        foreach (var (pn, pt, _) in declared) f.Vars[pn] = new Var { Type = pt };
        for (int i = 2; i < args.Count; i++)
        {
            string pn = args[i].Name ?? (i - 2 < declared.Count ? declared[i - 2].name : null);
            if (pn != null && f.Vars.TryGetValue(pn, out var v)) v.Value = Conv.To(v.Type, args[i].Value);
        }
        ExecInner(sql, f);
        for (int i = 2; i < args.Count; i++)
            if (args[i].Output) { string pn = args[i].Name ?? (i - 2 < declared.Count ? declared[i - 2].name : null); if (pn != null) args[i].OutValue = f.Get(pn)?.Value; }
        return 0;
    }

    void BindParams(IList<ProcedureParameter> ps, List<Arg> args, Frame f, string name, bool proc)
    {
        var parent = new Frame();
        for (int i = 0; i < ps.Count; i++)
        {
            var p = ps[i];
            var t = Tr.DataType(p.DataType);
            f.Vars[p.VariableName.Value] = new Var { Type = t, Value = p.Value == null ? null : Conv.To(t, Eval(p.Value, parent)) };
        }
        var given = new HashSet<string>(StringComparer.OrdinalIgnoreCase);
        for (int i = 0; i < args.Count; i++)
        {
            var a = args[i];
            string pn = a.Name;
            if (pn == null)
            {
                if (i >= ps.Count) throw new SqlErr(8144, $"Procedure or function {name} has too many arguments specified.", 16);
                pn = ps[i].VariableName.Value;
            }
            if (!pn.StartsWith("@")) pn = "@" + pn;
            var v = f.Get(pn);
            if (v == null)
            {
                if (!proc) continue;
                throw new SqlErr(8145, $"{pn} is not a parameter for procedure {name}.", 16);
            }
            given.Add(pn);
            if (!a.IsDefault) v.Value = Conv.To(v.Type, a.Value);
        }
        foreach (var p in ps)
            if (p.Value == null && !given.Contains(p.VariableName.Value) && p.Modifier != ParameterModifier.Output && proc)
                throw new SqlErr(201, $"Procedure or function '{name}' expects parameter '{p.VariableName.Value}', which was not supplied.", 16);
    }

    // ---------------- modules (procedures and functions) ----------------
    static readonly Dictionary<string, TSqlFragment> parsedModules = new();
    static readonly System.Runtime.CompilerServices.ConditionalWeakTable<TSqlFragment, string> moduleText = new();

    /// <summary>Runs a module's statements with its own text as the source (offsets point into it).</summary>
    void ExecModule(TSqlFragment mod, IList<TSqlStatement> stmts, Frame f)
    {
        var saved = Source;
        if (moduleText.TryGetValue(mod, out var text)) Source = text;
        try { ExecList(stmts, f); }
        finally { Source = saved; }
    }

    void SaveModule(string name, string type, TSqlStatement st, bool create)
    {
        string text = Source.Substring(st.StartOffset, st.FragmentLength);
        EnsureMeta();
        var exists = Scalar("SELECT 1 FROM __modules WHERE name = $n", new() { ["$n"] = name }) != null;
        if (create && exists) throw new SqlErr(2714, $"There is already an object named '{name}' in the database.", 16);
        if (!create && !exists && st is not CreateOrAlterProcedureStatement && st is not CreateOrAlterFunctionStatement)
            throw new SqlErr(208, $"Invalid object name '{name}'.", 16);
        Run("INSERT OR REPLACE INTO __modules (name, type, definition, created, id) VALUES ($n, $t, $d, $c, (SELECT id FROM __modules WHERE name = $n))",
            new() { ["$n"] = name, ["$t"] = type, ["$d"] = text, ["$c"] = Conv.DateStr(DateTime.Now) });
        Run("UPDATE __modules SET id = (SELECT ifnull(max(id), 1000) + 1 FROM __modules) WHERE name = $n AND id IS NULL", new() { ["$n"] = name });
    }

    void DropModules(IList<SchemaObjectName> objs, bool ifExists, string kind)
    {
        EnsureMeta();
        foreach (var o in objs)
        {
            int n = Run("DELETE FROM __modules WHERE name = $n", new() { ["$n"] = o.BaseIdentifier.Value });
            if (n == 0 && !ifExists) throw new SqlErr(3701, $"Cannot drop the {kind} '{o.BaseIdentifier.Value}', because it does not exist or you do not have permission.", 11);
        }
    }

    public TSqlFragment GetModule(string name)
    {
        EnsureMeta();
        var text = Conv.Str(Scalar("SELECT definition FROM __modules WHERE name = $n", new() { ["$n"] = name }));
        if (text == null) return null;
        lock (parsedModules)
        {
            if (parsedModules.TryGetValue(text, out var frag)) return frag;
            var script = Parse(text, out var errors);
            if (errors.Count > 0) throw new SqlErr(102, $"Stored module '{name}' does not parse: {errors[0].Message}", 16);
            frag = script.Batches[0].Statements[0];
            parsedModules[text] = frag;
            moduleText.AddOrUpdate(frag, text);
            return frag;
        }
    }

    readonly HashSet<SqliteConnection> metaDone = new();
    public void EnsureMeta()
    {
        var c = DbConn;
        if (metaDone.Contains(c)) return;
        using (var cmd = c.CreateCommand())
        {
            cmd.CommandText = "CREATE TABLE IF NOT EXISTS __modules (name TEXT PRIMARY KEY COLLATE NOCASE, type TEXT, definition TEXT, created TEXT, id INTEGER);" +
                              "CREATE TABLE IF NOT EXISTS __identity (tbl TEXT PRIMARY KEY COLLATE NOCASE, col TEXT, seed INTEGER, incr INTEGER, cur INTEGER)";
            cmd.ExecuteNonQuery();
        }
        metaDone.Add(c);
    }

    public bool IsUserFunction(string name)
    {
        EnsureMeta();
        return Scalar("SELECT 1 FROM __modules WHERE name = $n AND type IN ('FN','IF','TF')", new() { ["$n"] = name }) != null;
    }

    public TypeInfo FunctionReturnType(string name)
    {
        try { return GetModule(name) is FunctionStatementBody fb && fb.ReturnType is ScalarFunctionReturnType s ? Tr.DataType(s.DataType) : null; }
        catch (SqlErr) { return null; }
    }

    int fnDepth;
    public object CallFunction(string name, List<object> args)
    {
        var mod = GetModule(name) as FunctionStatementBody ?? throw new SqlErr(4121, $"Cannot find either column \"dbo\" or the user-defined function or aggregate \"dbo.{name}\", or the name is ambiguous.", 16);
        return CallFunctionBody(mod, args);
    }

    object CallFunctionBody(FunctionStatementBody fb, List<object> args)
    {
        if (fnDepth + procDepth >= 32) throw new SqlErr(217, "Maximum stored procedure, function, trigger, or view nesting level exceeded (limit 32).", 16);
        fnDepth++;
        var f = new Frame { ProcName = fb.Name.BaseIdentifier.Value, InProc = true };
        var savedFrame = CurFrame; var savedRc = RowCount;
        try
        {
            BindParams(fb.Parameters, args.Select(a => new Arg { Value = a }).ToList(), f, f.ProcName, false);
            if (fb.ReturnType is ScalarFunctionReturnType srt)
            {
                try { ExecModule(fb, fb.StatementList.Statements, f); }
                catch (ReturnSignal r) { return Conv.To(Tr.DataType(srt.DataType), r.Value); }
                return null;
            }
            throw new SqlErr(4121, $"'{f.ProcName}' is a table-valued function.", 16);
        }
        finally { fnDepth--; CurFrame = savedFrame; RowCount = savedRc; }
    }

    /// <summary>Runs a table-valued function into a temp table; returns the temp table's name.</summary>
    public string RunTableFunction(string name, List<object> args)
    {
        var fb = GetModule(name) as FunctionStatementBody ?? throw new SqlErr(208, $"Invalid object name '{name}'.", 16);
        var f = new Frame { ProcName = name, InProc = true };
        BindParams(fb.Parameters, args.Select(a => new Arg { Value = a }).ToList(), f, name, false);
        string tmp = "tvf" + (++tmpN) + "_" + name;
        switch (fb.ReturnType)
        {
            case SelectFunctionReturnType sel:
                {
                    var tr = new Tr(this, f);
                    string q = tr.Query(sel.SelectStatement.QueryExpression, null, out var cols);
                    var defs = cols.Select((c, i) => Tr.Q(string.IsNullOrEmpty(c.Name) ? "Column" + i : c.Name) + " " + (c.T?.ToString() ?? "")).ToList();
                    Run($"CREATE TEMP TABLE {Tr.Q(tmp)} ({string.Join(", ", defs)})", null);
                    Run($"INSERT INTO temp.{Tr.Q(tmp)} {q}", tr.Params, f);
                    break;
                }
            case TableValuedFunctionReturnType tv:
                {
                    CreateTable("temp." + Tr.Q(tmp), tmp, tv.DeclareTableVariableBody.Definition, f, true);
                    f.Vars[tv.DeclareTableVariableBody.VariableName.Value] = new Var { Table = tmp };
                    try { ExecModule(fb, fb.StatementList.Statements, f); } catch (ReturnSignal) { }
                    break;
                }
            default: throw new SqlErr(208, $"Invalid object name '{name}'.", 16);
        }
        InvalidateCols();
        return tmp;
    }

    // ---------------- tables ----------------
    readonly Dictionary<string, List<(string, TypeInfo)>> colCache = new(StringComparer.OrdinalIgnoreCase);
    public void InvalidateCols() => colCache.Clear();

    public List<(string Name, TypeInfo T)> TableCols(string sqlName)
    {
        string key = Db + "|" + sqlName;
        if (colCache.TryGetValue(key, out var c)) return c;
        var res = new List<(string, TypeInfo)>();
        string schema = "main", tbl = sqlName;
        int dot = sqlName.IndexOf("\".\"", StringComparison.Ordinal);
        if (sqlName.StartsWith("temp.")) { schema = "temp"; tbl = sqlName[5..]; }
        else if (dot > 0) { schema = sqlName[1..dot]; tbl = sqlName[(dot + 2)..]; }
        tbl = tbl.Trim('"').Replace("\"\"", "\"");
        try
        {
            using var cmd = DbConn.CreateCommand();
            cmd.CommandText = $"SELECT name, type FROM pragma_table_info($t, $s)";
            cmd.Parameters.AddWithValue("$t", tbl); cmd.Parameters.AddWithValue("$s", schema);
            using var r = cmd.ExecuteReader();
            while (r.Read()) res.Add((r.GetString(0), TypeInfo.Parse(r.IsDBNull(1) ? "" : r.GetString(1))));
        }
        catch (SqliteException) { }
        if (res.Count > 0) colCache[key] = res;
        return res;
    }

    public bool TableExists(string name)
    {
        string schema = name.StartsWith("#") ? "temp" : "main";
        return Scalar($"SELECT 1 FROM {(schema == "temp" ? "sqlite_temp_master" : "sqlite_master")} WHERE type IN ('table','view') AND name = $n COLLATE NOCASE", new() { ["$n"] = name }) != null;
    }

    public bool IsView(string name) => Scalar("SELECT 1 FROM sqlite_master WHERE type = 'view' AND name = $n COLLATE NOCASE", new() { ["$n"] = name }) != null;

    public string IdentityCol(string table)
    {
        if (table.StartsWith("#") || table.StartsWith("@") || table.StartsWith("tvf")) return TempIdentity.TryGetValue(table, out var tc) ? tc : null;
        EnsureMeta();
        return Conv.Str(Scalar("SELECT col FROM __identity WHERE tbl = $t", new() { ["$t"] = table.ToUpperInvariant() }));
    }
    readonly Dictionary<string, string> TempIdentity = new(StringComparer.OrdinalIgnoreCase);

    public object IdentCurrent(string table)
    {
        EnsureMeta();
        var t = SplitName(table).Last();
        return Scalar("SELECT cur FROM __identity WHERE tbl = $t", new() { ["$t"] = t.ToUpperInvariant() });
    }

    void CreateTable(string sqlName, string name, TableDefinition def, Frame f, bool temp)
    {
        var tr = new Tr(this, f);
        var parts = new List<string>();
        string identCol = null; long seed = 1, incr = 1;
        var pkCols = new List<string>();
        foreach (var cd in def.ColumnDefinitions)
        {
            string cn = cd.ColumnIdentifier.Value;
            if (cd.ComputedColumnExpression != null)
            {
                parts.Add($"{Tr.Q(cn)} AS ({tr.E(cd.ComputedColumnExpression, null)})");
                continue;
            }
            var t = Tr.DataType(cd.DataType);
            string typeText = t?.ToString() ?? Tr.TypeText(cd.DataType);
            var sb = new StringBuilder(Tr.Q(cn) + " " + typeText);
            if (t != null && t.IsString) sb.Append(" COLLATE TSQL");
            bool isIdent = cd.IdentityOptions != null;
            if (isIdent)
            {
                identCol = cn;
                if (cd.IdentityOptions.IdentitySeed != null) seed = Conv.ToLong(Eval(cd.IdentityOptions.IdentitySeed, f)) ?? 1;
                if (cd.IdentityOptions.IdentityIncrement != null) incr = Conv.ToLong(Eval(cd.IdentityOptions.IdentityIncrement, f)) ?? 1;
            }
            foreach (var c in cd.Constraints)
            {
                switch (c)
                {
                    case NullableConstraintDefinition n when !n.Nullable && !isIdent: sb.Append(" NOT NULL"); break;
                    case UniqueConstraintDefinition u when u.IsPrimaryKey: pkCols.Add(cn); break;
                    case UniqueConstraintDefinition: sb.Append(" UNIQUE"); break;
                }
            }
            if (cd.DefaultConstraint != null) sb.Append(" DEFAULT (" + DefaultSql(tr, cd.DefaultConstraint.Expression, t) + ")");
            else if (cd.IsRowGuidCol && t?.T == SqlT.Guid) { }
            parts.Add(sb.ToString());
        }
        foreach (var tc in def.TableConstraints)
        {
            if (tc is UniqueConstraintDefinition u)
            {
                var cols = u.Columns.Select(c => c.Column.MultiPartIdentifier.Identifiers[^1].Value).ToList();
                if (u.IsPrimaryKey) pkCols.AddRange(cols);
                else parts.Add("UNIQUE (" + string.Join(", ", cols.Select(Tr.Q)) + ")");
            }
            else if (tc is DefaultConstraintDefinition dc && dc.Column != null)
            {
                int idx = parts.FindIndex(p => p.StartsWith(Tr.Q(dc.Column.Value) + " ", StringComparison.OrdinalIgnoreCase));
                if (idx >= 0) parts[idx] += " DEFAULT (" + DefaultSql(tr, dc.Expression, null) + ")";
            }
        }
        if (pkCols.Count > 0) parts.Add("PRIMARY KEY (" + string.Join(", ", pkCols.Select(Tr.Q)) + ")");
        string create = $"CREATE {(temp ? "TEMP " : "")}TABLE {Tr.Q(name)} ({string.Join(", ", parts)})";
        if (!temp && TableExists(name)) throw new SqlErr(2714, $"There is already an object named '{name}' in the database.", 16);
        Run(create, null);
        if (identCol != null)
        {
            string key = name.ToUpperInvariant().Replace("'", "''");
            string metaTable = temp ? "temp.__tidentity" : "__identity";
            if (temp)
            {
                Run("CREATE TEMP TABLE IF NOT EXISTS __tidentity (tbl TEXT PRIMARY KEY COLLATE NOCASE, col TEXT, seed INTEGER, incr INTEGER, cur INTEGER)", null);
                TempIdentity[name] = identCol;
            }
            else EnsureMeta();
            Run($"INSERT OR REPLACE INTO {metaTable} (tbl, col, seed, incr, cur) VALUES ('{key}', $c, {seed}, {incr}, {seed - incr})", new() { ["$c"] = identCol });
            IdentityTrigger(name, identCol, temp);
        }
        InvalidateCols();
    }

    string DefaultSql(Tr tr, ScalarExpression e, TypeInfo t)
    {
        while (e is ParenthesisExpression p) e = p.Expression;
        string x = e switch
        {
            FunctionCall fc when fc.FunctionName.Value.Equals("getdate", StringComparison.OrdinalIgnoreCase) => "strftime('%Y-%m-%d %H:%M:%f', 'now', 'localtime')",
            FunctionCall fc when fc.FunctionName.Value.Equals("getutcdate", StringComparison.OrdinalIgnoreCase) => "strftime('%Y-%m-%d %H:%M:%f', 'now')",
            FunctionCall fc when fc.FunctionName.Value.Equals("newid", StringComparison.OrdinalIgnoreCase) =>
                "upper(substr(hex(randomblob(4)),1) || '-' || hex(randomblob(2)) || '-4' || substr(hex(randomblob(2)),2) || '-' || substr('89AB', 1 + (abs(random()) % 4), 1) || substr(hex(randomblob(2)),2) || '-' || hex(randomblob(6)))",
            ParameterlessCall pc when pc.ParameterlessCallType == ParameterlessCallType.CurrentTimestamp => "strftime('%Y-%m-%d %H:%M:%f', 'now', 'localtime')",
            _ => null
        };
        if (x != null) return x;
        var v = Eval(e, new Frame());
        if (t != null && v != null) v = Conv.To(t, v);
        return v switch { null => "NULL", string s => "'" + s.Replace("'", "''") + "'", byte[] b => "X'" + Convert.ToHexString(b) + "'", double d => d.ToString("R", System.Globalization.CultureInfo.InvariantCulture), _ => Conv.Str(v) };
    }

    void AlterAdd(AlterTableAddTableElementStatement at, Frame f)
    {
        string name = at.SchemaObjectName.BaseIdentifier.Value;
        var tr = new Tr(this, f);
        foreach (var cd in at.Definition.ColumnDefinitions)
        {
            var t = Tr.DataType(cd.DataType);
            string col = cd.ColumnIdentifier.Value;
            var sb = new StringBuilder($"ALTER TABLE {Tr.Q(name)} ADD COLUMN {Tr.Q(col)} {t?.ToString() ?? Tr.TypeText(cd.DataType)}");
            if (t != null && t.IsString) sb.Append(" COLLATE TSQL");
            bool notNull = cd.Constraints.OfType<NullableConstraintDefinition>().Any(n => !n.Nullable);
            string dflt = cd.DefaultConstraint != null ? DefaultSql(tr, cd.DefaultConstraint.Expression, t) : null;
            bool varying = dflt != null && (dflt.Contains("strftime") || dflt.Contains("random"));
            const string placeholder = "'__default_placeholder__'";
            if (varying) sb.Append(" DEFAULT (" + placeholder + ")");
            else if (dflt != null) sb.Append(" DEFAULT (" + dflt + ")");
            else if (notNull) sb.Append(" DEFAULT " + (t != null && t.IsString ? "''" : "0"));
            if (notNull) sb.Append(" NOT NULL");
            Run(sb.ToString(), null);
            if (varying)
            {
                // SQLite adds columns with constant defaults only: fill the rows, then write the real default into the schema
                Run($"UPDATE {Tr.Q(name)} SET {Tr.Q(col)} = {dflt}", null);
                RewriteTableSql(name, sql => sql.Replace("DEFAULT (" + placeholder + ")", "DEFAULT (" + dflt + ")"));
            }
        }
        InvalidateCols();
    }

    /// <summary>Changes the stored CREATE TABLE text (what SQLite's ALTER TABLE can't); read again on reopen.</summary>
    void RewriteTableSql(string tbl, Func<string, string> change)
    {
        var sql = Conv.Str(Scalar("SELECT sql FROM sqlite_master WHERE type = 'table' AND name = $n COLLATE NOCASE", new() { ["$n"] = tbl }));
        if (sql == null) throw new SqlErr(4902, $"Cannot find the object \"{tbl}\" because it does not exist or you do not have permissions.", 16);
        var newSql = change(sql);
        if (newSql == sql) return;
        Run("PRAGMA writable_schema = ON", null);
        try
        {
            Run("UPDATE sqlite_master SET sql = $s WHERE type = 'table' AND name = $n COLLATE NOCASE", new() { ["$s"] = newSql, ["$n"] = tbl });
            long v = Conv.ToLong(Scalar("PRAGMA schema_version", null)) ?? 0;
            Run($"PRAGMA schema_version = {v + 1}", null);
        }
        finally { Run("PRAGMA writable_schema = OFF", null); }
        InvalidateCols();
    }

    void IdentityTrigger(string name, string identCol, bool temp)
    {
        string key = name.ToUpperInvariant().Replace("'", "''");
        string meta = temp ? "__tidentity" : "__identity";
        string ic = Tr.Q(identCol), qt = Tr.Q(name);
        Run($"DROP TRIGGER IF EXISTS {(temp ? "temp." : "")}{Tr.Q("__ident_" + name)}", null);
        Run($"CREATE {(temp ? "TEMP " : "")}TRIGGER {Tr.Q("__ident_" + name)} AFTER INSERT ON {qt} BEGIN " +
            $"UPDATE {meta} SET cur = CASE WHEN NEW.{ic} IS NULL THEN cur + incr WHEN (NEW.{ic} - cur) * incr > 0 THEN NEW.{ic} ELSE cur END WHERE tbl = '{key}'; " +
            $"UPDATE {qt} SET {ic} = (SELECT cur FROM {meta} WHERE tbl = '{key}') WHERE rowid = NEW.rowid AND NEW.{ic} IS NULL; END", null);
    }

    void AlterColumn(AlterTableAlterColumnStatement ac, Frame f)
    {
        // SQLite keeps the value of any type in a column; the declared type is rewritten in the schema text.
        if (ac.DataType == null) return;
        string tbl = ac.SchemaObjectName.BaseIdentifier.Value, col = ac.ColumnIdentifier.Value;
        var t = Tr.DataType(ac.DataType);
        var rx = new Regex("(\"" + Regex.Escape(col) + "\"\\s+)([A-Z]+(?:\\([^)]*\\))?)", RegexOptions.IgnoreCase);
        RewriteTableSql(tbl, sql => rx.Replace(sql, m => m.Groups[1].Value + (t?.ToString() ?? Tr.TypeText(ac.DataType)), 1));
    }
}
