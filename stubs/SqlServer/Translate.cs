// Stands in for SQL Server: translation of T-SQL queries and expressions (ScriptDom tree) into SQLite SQL.
// T-SQL built-ins become the tsql_* functions registered on every SQLite connection (Funcs.cs).
using System.Globalization;
using System.Text;
using Microsoft.SqlServer.TransactSql.ScriptDom;

namespace SqlServerStandIn;

public sealed class Src { public string Alias, Table, Sql; public List<(string Name, TypeInfo T)> Cols = new(); }
public sealed class Scope { public List<Src> Srcs = new(); public Scope Parent; }
public sealed class OutCol { public string Name; public TypeInfo T; }

public sealed partial class Tr
{
    readonly Session S; readonly Frame F;
    public bool AssignMode, AssignAsColumns;
    public Dictionary<string, object> Params = new();
    int pn;
    public Tr(Session s, Frame f) { S = s; F = f; }

    public static string Q(string id) => "\"" + id.Replace("\"", "\"\"") + "\"";
    public string P(object v) { var n = "@p" + (pn++); Params[n] = v; return n; }
    static string Lit(string s) => "'" + s.Replace("'", "''") + "'";

    // ---------------- tables ----------------
    readonly Dictionary<string, List<(string Name, TypeInfo T)>> ctes = new(StringComparer.OrdinalIgnoreCase);

    /// <summary>WITH name (cols) AS (query), ...: SQLite's own WITH, the names known as tables.</summary>
    public string With(WithCtesAndXmlNamespaces w)
    {
        if (w == null || w.CommonTableExpressions.Count == 0) return "";
        var parts = new List<string>();
        foreach (var cte in w.CommonTableExpressions)
        {
            string name = cte.ExpressionName.Value;
            // recursive CTEs see their own columns while the body is translated
            if (cte.Columns.Count > 0) ctes[name] = cte.Columns.Select(c => (c.Value, (TypeInfo)null)).ToList();
            string q = Query(cte.QueryExpression, null, out var cols);
            var names = cte.Columns.Count > 0 ? cte.Columns.Select(c => c.Value).ToList() : cols.Select((c, i) => string.IsNullOrEmpty(c.Name) ? "Column" + i : c.Name).ToList();
            ctes[name] = names.Select((n, i) => (n, i < cols.Count ? cols[i].T : null)).ToList();
            parts.Add(Q(name) + "(" + string.Join(", ", names.Select(Q)) + ") AS (" + q + ")");
        }
        bool recursive = w.CommonTableExpressions.Any(c => c.QueryExpression is BinaryQueryExpression);
        return "WITH " + (recursive ? "RECURSIVE " : "") + string.Join(", ", parts) + " ";
    }

    public Src Table(SchemaObjectName so, string alias)
    {
        string name = so.BaseIdentifier.Value;
        if (so.SchemaIdentifier == null && ctes.TryGetValue(name, out var cteCols))
            return new Src { Alias = alias ?? name, Table = name, Sql = Q(name), Cols = cteCols };
        string schema = so.SchemaIdentifier?.Value, db = so.DatabaseIdentifier?.Value;
        var src = new Src { Alias = alias ?? name, Table = name };
        var sys = S.SysView(schema, name);
        if (sys != null) { src.Sql = sys; src.Cols = S.TableCols(sys); return src; }
        string prefix = "";
        if (name.StartsWith("#")) prefix = "temp.";
        else if (db != null && !db.Equals(S.Db, StringComparison.OrdinalIgnoreCase)) prefix = S.AttachDb(db) + ".";
        src.Sql = prefix + Q(name);
        src.Cols = S.TableCols(src.Sql);
        if (src.Cols.Count == 0 && prefix == "" && S.IsView(name)) src.Cols = S.TableCols(src.Sql);
        if (src.Cols.Count == 0 && prefix == "" && !S.TableExists(name))
            throw new SqlErr(208, $"Invalid object name '{name}'.", 16);
        return src;
    }

    public string FromItem(TableReference t, Scope sc) => TableRef(t, sc);

    string TableRef(TableReference t, Scope sc)
    {
        switch (t)
        {
            case NamedTableReference n:
                {
                    var s = Table(n.SchemaObject, n.Alias?.Value);
                    sc.Srcs.Add(s);
                    return s.Sql + (n.Alias != null ? " AS " + Q(n.Alias.Value) : (s.Sql != Q(s.Table) ? " AS " + Q(s.Table) : ""));
                }
            case VariableTableReference v:
                {
                    var tv = F.Get(v.Variable.Name);
                    if (tv?.Table == null) throw new SqlErr(1087, $"Must declare the table variable \"{v.Variable.Name}\".", 15);
                    var s = new Src { Alias = v.Alias?.Value ?? v.Variable.Name, Table = v.Variable.Name, Sql = "temp." + Q(tv.Table) };
                    s.Cols = S.TableCols(s.Sql); sc.Srcs.Add(s);
                    return s.Sql + " AS " + Q(s.Alias);
                }
            case QualifiedJoin j:
                {
                    string a = TableRef(j.FirstTableReference, sc), b = TableRef(j.SecondTableReference, sc);
                    string kind = j.QualifiedJoinType switch { QualifiedJoinType.LeftOuter => " LEFT JOIN ", QualifiedJoinType.RightOuter => " RIGHT JOIN ", QualifiedJoinType.FullOuter => " FULL JOIN ", _ => " JOIN " };
                    return a + kind + b + " ON " + B(j.SearchCondition, sc);
                }
            case UnqualifiedJoin u:
                {
                    string a = TableRef(u.FirstTableReference, sc), b = TableRef(u.SecondTableReference, sc);
                    if (u.UnqualifiedJoinType == UnqualifiedJoinType.OuterApply) return a + " LEFT JOIN " + b + " ON 1";
                    return a + " CROSS JOIN " + b;
                }
            case JoinParenthesisTableReference jp: return "(" + TableRef(jp.Join, sc) + ")";
            case QueryDerivedTable d:
                {
                    var sub = new Scope { Parent = sc.Parent };
                    string q = Query(d.QueryExpression, sub, out var cols);
                    var s = new Src { Alias = d.Alias?.Value, Table = d.Alias?.Value, Sql = "(" + q + ")" };
                    for (int i = 0; i < cols.Count; i++) s.Cols.Add((d.Columns.Count > i ? d.Columns[i].Value : cols[i].Name, cols[i].T));
                    sc.Srcs.Add(s);
                    if (d.Columns.Count > 0)
                        return "(SELECT * FROM (" + q + ")) AS " + Q(s.Alias);
                    return "(" + q + ") AS " + Q(s.Alias ?? "_d" + pn++);
                }
            case SchemaObjectFunctionTableReference f:
                {
                    var args = f.Parameters.Select(p => S.Eval(p, F)).ToList();
                    string tmp = S.RunTableFunction(f.SchemaObject.BaseIdentifier.Value, args);
                    var s = new Src { Alias = f.Alias?.Value ?? f.SchemaObject.BaseIdentifier.Value, Table = tmp, Sql = "temp." + Q(tmp) };
                    s.Cols = S.TableCols(s.Sql); sc.Srcs.Add(s);
                    return s.Sql + " AS " + Q(s.Alias);
                }
            default: throw new SqlErr(102, "Unsupported table source " + t.GetType().Name, 15);
        }
    }

    // ---------------- queries ----------------
    public string Query(QueryExpression q, Scope outer, out List<OutCol> cols, List<SelectSetVariable> assigns = null)
    {
        switch (q)
        {
            case QuerySpecification qs: return Spec(qs, outer, out cols, assigns);
            case QueryParenthesisExpression p:
                {
                    var s = Query(p.QueryExpression, outer, out cols);
                    return Wrap(s, p.OrderByClause, cols, null);
                }
            case BinaryQueryExpression b:
                {
                    string a = Query(b.FirstQueryExpression, outer, out cols);
                    string c = Query(b.SecondQueryExpression, outer, out var cols2);
                    for (int i = 0; i < cols.Count && i < cols2.Count; i++) cols[i].T = UnionType(cols[i].T, cols2[i].T);
                    string op = b.BinaryQueryExpressionType switch { BinaryQueryExpressionType.Except => " EXCEPT ", BinaryQueryExpressionType.Intersect => " INTERSECT ", _ => b.All ? " UNION ALL " : " UNION " };
                    static bool Plain(QueryExpression x) => x is QuerySpecification qx && qx.OrderByClause == null && qx.TopRowFilter == null && qx.OffsetClause == null;
                    string s = (Plain(b.FirstQueryExpression) ? a : "SELECT * FROM (" + a + ")") + op + (Plain(b.SecondQueryExpression) ? c : "SELECT * FROM (" + c + ")");
                    return Wrap(s, b.OrderByClause, cols, null);
                }
            default: throw new SqlErr(102, "Unsupported query " + q.GetType().Name, 15);
        }
    }

    /// <summary>The type of a UNION column: the number of higher precedence, the date over text, else the first branch's.</summary>
    static TypeInfo UnionType(TypeInfo a, TypeInfo b)
    {
        if (a == null || b == null) return a ?? b;
        if (a.IsNumeric && b.IsNumeric) return Prec(b) > Prec(a) ? b : a;
        if (a.IsString && b.IsDate) return b;
        return a;
    }

    string Wrap(string s, OrderByClause ob, List<OutCol> cols, TopRowFilter top)
    {
        if (ob == null && top == null) return s;
        var sc = new Scope();
        var src = new Src { Alias = "_u", Sql = "(" + s + ")" };
        foreach (var c in cols) src.Cols.Add((c.Name, c.T));
        sc.Srcs.Add(src);
        var sb = new StringBuilder("SELECT * FROM (" + s + ") AS _u");
        if (ob != null) sb.Append(" ORDER BY " + string.Join(", ", ob.OrderByElements.Select(o => UnqualOrder(o, sc))));
        if (top != null) sb.Append(" LIMIT " + E(top.Expression, sc));
        return sb.ToString();
    }

    string UnqualOrder(ExpressionWithSortOrder o, Scope sc)
    {
        stripQual = true;
        try { return E(o.Expression, sc) + (o.SortOrder == SortOrder.Descending ? " DESC" : ""); }
        finally { stripQual = false; }
    }
    bool stripQual;

    string Spec(QuerySpecification qs, Scope outer, out List<OutCol> cols, List<SelectSetVariable> assigns)
    {
        var sc = new Scope { Parent = outer };
        string from = null;
        if (qs.FromClause != null) from = string.Join(", ", qs.FromClause.TableReferences.Select(t => TableRef(t, sc)));
        cols = new List<OutCol>();
        var items = new List<string>();
        foreach (var el in qs.SelectElements)
        {
            switch (el)
            {
                case SelectStarExpression star:
                    {
                        string qual = star.Qualifier?.Identifiers.Last().Value;
                        foreach (var s in sc.Srcs)
                        {
                            if (qual != null && !qual.Equals(s.Alias, StringComparison.OrdinalIgnoreCase) && !qual.Equals(s.Table, StringComparison.OrdinalIgnoreCase)) continue;
                            string a = s.Alias != null ? Q(s.Alias) + "." : "";
                            foreach (var c in s.Cols) { items.Add(a + Q(c.Name)); cols.Add(new OutCol { Name = c.Name, T = c.T }); }
                        }
                        break;
                    }
                case SelectScalarExpression se:
                    {
                        string x = E(se.Expression, sc);
                        var bare = se.Expression;
                        while (bare is ParenthesisExpression pe) bare = pe.Expression;   // SELECT DISTINCT(col) keeps the column's name
                        string name = se.ColumnName?.Value ?? (bare is ColumnReferenceExpression cr && cr.MultiPartIdentifier != null ? cr.MultiPartIdentifier.Identifiers.Last().Value : "");
                        items.Add(x + " AS " + Q(name.Length == 0 ? "_c" + items.Count : name));
                        cols.Add(new OutCol { Name = name, T = T(se.Expression, sc) });
                        break;
                    }
                case SelectSetVariable sv when AssignAsColumns:
                    {
                        items.Add(E(sv.Expression, sc) + " AS " + Q("_c" + items.Count));
                        cols.Add(new OutCol { Name = sv.Variable.Name, T = T(sv.Expression, sc) });
                        break;
                    }
                case SelectSetVariable sv:
                    {
                        var v = F.Get(sv.Variable.Name) ?? throw new SqlErr(137, $"Must declare the scalar variable \"{sv.Variable.Name}\".", 15);
                        string x = E(sv.Expression, sc);
                        if (sv.AssignmentKind != AssignmentKind.Equals)
                        {
                            string cur = $"tsql_getvar('{sv.Variable.Name}')";
                            x = sv.AssignmentKind switch
                            {
                                AssignmentKind.AddEquals => $"tsql_add({cur}, {x})",
                                AssignmentKind.SubtractEquals => $"({cur} - {x})",
                                AssignmentKind.MultiplyEquals => $"({cur} * {x})",
                                AssignmentKind.DivideEquals => $"({cur} / {x})",
                                _ => x
                            };
                        }
                        items.Add($"tsql_setvar('{sv.Variable.Name}', {x})");
                        cols.Add(new OutCol { Name = sv.Variable.Name });
                        break;
                    }
            }
        }
        var sb = new StringBuilder("SELECT ");
        if (qs.UniqueRowFilter == UniqueRowFilter.Distinct) sb.Append("DISTINCT ");
        sb.Append(string.Join(", ", items));
        if (from != null) sb.Append(" FROM ").Append(from);
        if (qs.WhereClause?.SearchCondition != null) sb.Append(" WHERE ").Append(B(qs.WhereClause.SearchCondition, sc));
        if (qs.GroupByClause != null)
            sb.Append(" GROUP BY ").Append(string.Join(", ", qs.GroupByClause.GroupingSpecifications.Select(g => g is ExpressionGroupingSpecification eg ? E(eg.Expression, sc) : throw new SqlErr(102, "Unsupported GROUP BY", 15))));
        if (qs.HavingClause != null) sb.Append(" HAVING ").Append(B(qs.HavingClause.SearchCondition, sc));
        if (qs.OrderByClause != null)
        {
            // ORDER BY may name select-list aliases; SQLite accepts them as well.
            var oc = cols;
            sb.Append(" ORDER BY ").Append(string.Join(", ", qs.OrderByClause.OrderByElements.Select(o => OrderItem(o, sc, oc))));
        }
        if (qs.TopRowFilter != null)
        {
            if (qs.TopRowFilter.Percent)
            {
                string cnt = "(SELECT COUNT(*) FROM (" + sb + "))";
                sb.Append(" LIMIT CAST((" + cnt + " * " + E(qs.TopRowFilter.Expression, sc) + " + 99) / 100 AS INTEGER)");
            }
            else sb.Append(" LIMIT ").Append(E(qs.TopRowFilter.Expression, sc));
        }
        if (qs.OffsetClause != null)
        {
            if (qs.TopRowFilter == null) sb.Append(" LIMIT " + E(qs.OffsetClause.FetchExpression, sc));
            sb.Append(" OFFSET " + E(qs.OffsetClause.OffsetExpression, sc));
        }
        return sb.ToString();
    }

    string OrderItem(ExpressionWithSortOrder o, Scope sc, List<OutCol> cols)
    {
        string x;
        if (o.Expression is ColumnReferenceExpression cr && cr.MultiPartIdentifier?.Identifiers.Count == 1
            && cols.Any(c => c.Name.Equals(cr.MultiPartIdentifier.Identifiers[0].Value, StringComparison.OrdinalIgnoreCase))
            && Resolve(cr, sc, out _) == null)
            x = Q(cr.MultiPartIdentifier.Identifiers[0].Value);
        else x = E(o.Expression, sc);
        return x + (o.SortOrder == SortOrder.Descending ? " DESC" : "");
    }

    // ---------------- columns ----------------
    Src Resolve(ColumnReferenceExpression cr, Scope sc, out TypeInfo type)
    {
        type = null;
        var ids = cr.MultiPartIdentifier.Identifiers;
        string col = ids[^1].Value;
        string qual = ids.Count >= 2 ? ids[^2].Value : null;
        for (var s = sc; s != null; s = s.Parent)
            foreach (var src in s.Srcs)
            {
                if (qual != null && !qual.Equals(src.Alias, StringComparison.OrdinalIgnoreCase) && !qual.Equals(src.Table, StringComparison.OrdinalIgnoreCase)) continue;
                foreach (var c in src.Cols)
                    if (c.Name.Equals(col, StringComparison.OrdinalIgnoreCase)) { type = c.T; return src; }
            }
        return null;
    }

    string Column(ColumnReferenceExpression cr, Scope sc)
    {
        if (cr.ColumnType == ColumnType.Wildcard) return "*";
        var ids = cr.MultiPartIdentifier.Identifiers;
        string col = ids[^1].Value;
        var src = Resolve(cr, sc, out _);
        if (src == null && ids.Count == 1)
        {
            // T-SQL lets a few keywords stand where an expression is expected
            return Q(col);
        }
        if (stripQual || ids.Count == 1) return Q(col);
        string qual = ids[^2].Value;
        if (src != null && src.Alias != null) return Q(src.Alias) + "." + Q(col);
        return Q(qual) + "." + Q(col);
    }

    // ---------------- static types ----------------
    public TypeInfo T(ScalarExpression e, Scope sc)
    {
        switch (e)
        {
            case null: return null;
            case IntegerLiteral il: return long.TryParse(il.Value, out var l) && l is >= int.MinValue and <= int.MaxValue ? TypeInfo.Int : TypeInfo.BigInt;
            case NumericLiteral nl: { var sc2 = nl.Value.Contains('.') ? nl.Value.Length - nl.Value.IndexOf('.') - 1 : 0; return new TypeInfo(SqlT.Decimal, 0, 38, (byte)sc2); }
            case RealLiteral: return TypeInfo.Float;
            case MoneyLiteral: return new TypeInfo(SqlT.Money);
            case StringLiteral sl: return new TypeInfo(sl.IsNational ? SqlT.NVarChar : SqlT.VarChar, Math.Max(1, sl.Value.Length));
            case IdentifierLiteral: return TypeInfo.NVarChar;
            case BinaryLiteral: return TypeInfo.VarBinaryMax;
            case NullLiteral: return null;
            case VariableReference v: return F.Get(v.Name)?.Type;
            case GlobalVariableExpression g: return g.Name.ToUpperInvariant() is "@@VERSION" or "@@SERVERNAME" or "@@SERVICENAME" ? TypeInfo.NVarChar : TypeInfo.Int;
            case ColumnReferenceExpression cr: if (cr.MultiPartIdentifier == null) return null; Resolve(cr, sc, out var t); return t;
            case ParenthesisExpression p: return T(p.Expression, sc);
            case UnaryExpression u: return T(u.Expression, sc);
            case BinaryExpression b:
                {
                    var a = T(b.FirstExpression, sc); var c = T(b.SecondExpression, sc);
                    if (b.BinaryExpressionType == BinaryExpressionType.Add)
                    {
                        if (a != null && c != null && a.IsString && c.IsString) return TypeInfo.NVarChar;
                        if (a != null && a.IsDate) return a;
                    }
                    if (a == null || c == null) return a ?? c;
                    if (a.IsNumeric && c.IsNumeric) return Prec(a) >= Prec(c) ? a : c;
                    if (a.IsNumeric) return a; if (c.IsNumeric) return c;
                    return a;
                }
            case CastCall cc: return DataType(cc.DataType, true);
            case ConvertCall cv: return DataType(cv.DataType, true);
            case TryCastCall tc: return DataType(tc.DataType, true);
            case TryConvertCall tv: return DataType(tv.DataType, true);
            case SearchedCaseExpression s: return s.WhenClauses.Select(w => T(w.ThenExpression, sc)).FirstOrDefault(x => x != null) ?? T(s.ElseExpression, sc);
            case SimpleCaseExpression s: return s.WhenClauses.Select(w => T(w.ThenExpression, sc)).FirstOrDefault(x => x != null) ?? T(s.ElseExpression, sc);
            case CoalesceExpression co: return co.Expressions.Select(x => T(x, sc)).FirstOrDefault(x => x != null);
            case NullIfExpression ni: return T(ni.FirstExpression, sc);
            case IIfCall ii: return T(ii.ThenExpression, sc) ?? T(ii.ElseExpression, sc);
            case ScalarSubquery sq:
                {
                    try { var saved = Params; Query(sq.QueryExpression, sc, out var cols); return cols.Count > 0 ? cols[0].T : null; }
                    catch (SqlErr) { return null; }
                }
            case ParameterlessCall pc: return pc.ParameterlessCallType == ParameterlessCallType.CurrentTimestamp ? TypeInfo.DateTime : TypeInfo.NVarChar;
            case LeftFunctionCall: case RightFunctionCall: return TypeInfo.NVarChar;
            case FunctionCall fc: return FuncType(fc, sc);
        }
        return null;
    }

    static int Prec(TypeInfo t) => t.T switch { SqlT.Bit => 0, SqlT.TinyInt => 1, SqlT.SmallInt => 2, SqlT.Int => 3, SqlT.BigInt => 4, SqlT.Decimal => 5, SqlT.Money => 5, SqlT.Real => 6, SqlT.Float => 7, _ => 0 };

    TypeInfo FuncType(FunctionCall fc, Scope sc)
    {
        string n = fc.FunctionName.Value.ToUpperInvariant();
        if (fc.CallTarget != null) return S.FunctionReturnType(fc.FunctionName.Value);
        switch (n)
        {
            case "GETDATE": case "GETUTCDATE": case "SYSDATETIME": case "DATEADD": case "EOMONTH": case "SYSUTCDATETIME": return TypeInfo.DateTime;
            case "DATEFROMPARTS": return TypeInfo.Date;
            case "DATEDIFF": case "DATEPART": case "YEAR": case "MONTH": case "DAY": case "LEN": case "CHARINDEX": case "PATINDEX": case "COUNT": case "ISNUMERIC": case "ISDATE":
            case "DB_ID": case "OBJECT_ID": case "OBJECTPROPERTY": case "DATALENGTH": case "ASCII": case "UNICODE": case "SIGN": case "@@ROWCOUNT": case "ERROR_NUMBER": case "ERROR_SEVERITY": case "ERROR_STATE": case "ERROR_LINE": case "FULLTEXTSERVICEPROPERTY": case "IS_SRVROLEMEMBER": case "IS_MEMBER": case "HAS_DBACCESS":
                return TypeInfo.Int;
            case "COUNT_BIG": case "ROW_NUMBER": case "RANK": case "DENSE_RANK": case "NTILE": return TypeInfo.BigInt;
            case "NEWID": return TypeInfo.Guid;
            case "SCOPE_IDENTITY": case "IDENT_CURRENT": return new TypeInfo(SqlT.Decimal, 0, 38, 0);
            case "SUM": case "MAX": case "MIN": case "AVG": case "ABS": case "ROUND": case "CEILING": case "FLOOR":
                return fc.Parameters.Count > 0 ? T(fc.Parameters[0], sc) : null;
            case "ISNULL": return fc.Parameters.Count > 0 ? T(fc.Parameters[0], sc) ?? T(fc.Parameters[1], sc) : null;
            case "SUBSTRING":
                {
                    var t0 = fc.Parameters.Count > 0 ? T(fc.Parameters[0], sc) : null;
                    return t0 == null ? null : t0.IsBinary ? TypeInfo.VarBinaryMax : TypeInfo.NVarChar;   // unknown: typed from the values
                }
            case "RAND": case "POWER": case "SQRT": case "LOG": case "EXP": case "PI": case "SQUARE": return TypeInfo.Float;
            case "SERVERPROPERTY": case "DATABASEPROPERTYEX": return null;
            default: return n.StartsWith("ERROR_") || n.EndsWith("NAME") ? TypeInfo.NVarChar : (S.IsUserFunction(n) ? S.FunctionReturnType(n) : TypeInfo.NVarChar);
        }
    }

    public static TypeInfo DataType(DataTypeReference dt, bool cast = false)
    {
        if (dt is SqlDataTypeReference s)
        {
            string name = s.SqlDataTypeOption.ToString();
            if (s.Parameters.Count > 0) name += "(" + string.Join(",", s.Parameters.Select(p => p is MaxLiteral ? "MAX" : p.Value)) + ")";
            else if (s.SqlDataTypeOption is SqlDataTypeOption.Char or SqlDataTypeOption.NChar or SqlDataTypeOption.Binary or SqlDataTypeOption.VarChar or SqlDataTypeOption.NVarChar or SqlDataTypeOption.VarBinary)
                name += cast ? "(30)" : "(1)";
            return TypeInfo.Parse(name);
        }
        var n = dt.Name.BaseIdentifier.Value;
        return TypeInfo.Parse(n) ?? TypeInfo.NVarChar;
    }

    public static string TypeText(DataTypeReference dt)
    {
        if (dt is SqlDataTypeReference s)
        {
            string name = s.SqlDataTypeOption.ToString().ToUpperInvariant();
            if (s.Parameters.Count > 0) name += "(" + string.Join(",", s.Parameters.Select(p => p is MaxLiteral ? "MAX" : p.Value)) + ")";
            else if (s.SqlDataTypeOption is SqlDataTypeOption.Char or SqlDataTypeOption.NChar or SqlDataTypeOption.Binary or SqlDataTypeOption.VarChar or SqlDataTypeOption.NVarChar or SqlDataTypeOption.VarBinary) name += "(30)";
            return name;
        }
        return dt.Name.BaseIdentifier.Value.ToUpperInvariant();
    }

    // ---------------- scalar expressions ----------------
    public string E(ScalarExpression e, Scope sc)
    {
        switch (e)
        {
            case IntegerLiteral il: return il.Value;
            case NumericLiteral nl: return nl.Value.StartsWith(".") ? "0" + nl.Value : nl.Value;
            case RealLiteral rl: return double.Parse(rl.Value, CultureInfo.InvariantCulture).ToString("R", CultureInfo.InvariantCulture);
            case MoneyLiteral ml: return ml.Value.TrimStart('$');
            case StringLiteral sl: return Lit(sl.Value);
            case IdentifierLiteral idl: return Lit(idl.Value);
            case NullLiteral: return "NULL";
            case DefaultLiteral: return "NULL";
            case BinaryLiteral bl:
                {
                    var h = bl.Value.StartsWith("0x", StringComparison.OrdinalIgnoreCase) ? bl.Value[2..] : bl.Value;
                    if (h.Length % 2 == 1) h = "0" + h;
                    return "X'" + h + "'";
                }
            case VariableReference v:
                {
                    var var = F.Get(v.Name) ?? throw new SqlErr(137, $"Must declare the scalar variable \"{v.Name}\".", 15);
                    if (AssignMode) return $"tsql_getvar('{v.Name}')";
                    return P(var.Value);
                }
            case GlobalVariableExpression g: return P(S.Global(g.Name, F));
            case ColumnReferenceExpression cr:
                if (cr.ColumnType == ColumnType.Wildcard) return "*";
                if (cr.MultiPartIdentifier == null) return "NULL";
                return Column(cr, sc);
            case ParenthesisExpression p: return "(" + E(p.Expression, sc) + ")";
            case UnaryExpression u when u.UnaryExpressionType == UnaryExpressionType.BitwiseNot && T(u.Expression, sc)?.T == SqlT.Bit:
                return $"(CASE WHEN {E(u.Expression, sc)} IS NULL THEN NULL WHEN {E(u.Expression, sc)} = 0 THEN 1 ELSE 0 END)";
            case UnaryExpression u:
                return u.UnaryExpressionType switch { UnaryExpressionType.Negative => "(-" + E(u.Expression, sc) + ")", UnaryExpressionType.BitwiseNot => "(~" + E(u.Expression, sc) + ")", _ => E(u.Expression, sc) };
            case BinaryExpression b:
                {
                    string x = E(b.FirstExpression, sc), y = E(b.SecondExpression, sc);
                    switch (b.BinaryExpressionType)
                    {
                        case BinaryExpressionType.Add:
                            {
                                var ta = T(b.FirstExpression, sc); var tb = T(b.SecondExpression, sc);
                                if (ta != null && tb != null && ta.IsNumeric && tb.IsNumeric) return "(" + x + " + " + y + ")";
                                if (ta != null && ta.IsDate) return $"tsql_dateadd('day', {y}, {x})";
                                return $"tsql_add({x}, {y})";
                            }
                        case BinaryExpressionType.Subtract:
                            {
                                var ta = T(b.FirstExpression, sc);
                                if (ta != null && ta.IsDate) return $"tsql_dateadd('day', -({y}), {x})";
                                return "(" + x + " - " + y + ")";
                            }
                        case BinaryExpressionType.Multiply: return "(" + x + " * " + y + ")";
                        case BinaryExpressionType.Divide: return $"tsql_div({x}, {y})";
                        case BinaryExpressionType.Modulo: return "(" + x + " % " + y + ")";
                        case BinaryExpressionType.BitwiseAnd: return "(" + x + " & " + y + ")";
                        case BinaryExpressionType.BitwiseOr: return "(" + x + " | " + y + ")";
                        case BinaryExpressionType.BitwiseXor: return $"tsql_xor({x}, {y})";
                    }
                    break;
                }
            case CastCall cc: return $"tsql_convert('{TypeText(cc.DataType)}', {E(cc.Parameter, sc)}, {DefaultStyle(cc.DataType, cc.Parameter, sc)})";
            case ConvertCall cv: return $"tsql_convert('{TypeText(cv.DataType)}', {E(cv.Parameter, sc)}, {(cv.Style == null ? DefaultStyle(cv.DataType, cv.Parameter, sc) : E(cv.Style, sc))})";
            case TryCastCall tc: return $"tsql_tryconvert('{TypeText(tc.DataType)}', {E(tc.Parameter, sc)}, -1)";
            case TryConvertCall tv: return $"tsql_tryconvert('{TypeText(tv.DataType)}', {E(tv.Parameter, sc)}, {(tv.Style == null ? "-1" : E(tv.Style, sc))})";
            case SearchedCaseExpression s:
                {
                    var sb = new StringBuilder("CASE");
                    foreach (var w in s.WhenClauses) sb.Append(" WHEN ").Append(B(w.WhenExpression, sc)).Append(" THEN ").Append(E(w.ThenExpression, sc));
                    if (s.ElseExpression != null) sb.Append(" ELSE ").Append(E(s.ElseExpression, sc));
                    return sb.Append(" END").ToString();
                }
            case SimpleCaseExpression s:
                {
                    var sb = new StringBuilder("CASE " + E(s.InputExpression, sc));
                    var ti = T(s.InputExpression, sc);
                    foreach (var w in s.WhenClauses) sb.Append(" WHEN ").Append(Coerce(w.WhenExpression, ti, sc)).Append(ti == null || ti.IsString ? " COLLATE TSQL" : "").Append(" THEN ").Append(E(w.ThenExpression, sc));
                    if (s.ElseExpression != null) sb.Append(" ELSE ").Append(E(s.ElseExpression, sc));
                    return sb.Append(" END").ToString();
                }
            case CoalesceExpression co: return co.Expressions.Count == 1 ? E(co.Expressions[0], sc) : "coalesce(" + string.Join(", ", co.Expressions.Select(x => E(x, sc))) + ")";
            case NullIfExpression ni: return $"nullif({E(ni.FirstExpression, sc)}, {E(ni.SecondExpression, sc)})";
            case IIfCall ii: return $"CASE WHEN {B(ii.Predicate, sc)} THEN {E(ii.ThenExpression, sc)} ELSE {E(ii.ElseExpression, sc)} END";
            case ScalarSubquery sq: return "(" + Query(sq.QueryExpression, sc, out _) + ")";
            case ParameterlessCall pc:
                return pc.ParameterlessCallType switch
                {
                    ParameterlessCallType.CurrentTimestamp => "tsql_getdate()",
                    ParameterlessCallType.CurrentDate => "tsql_convert('DATE', tsql_getdate(), -1)",
                    _ => P(pc.ParameterlessCallType == ParameterlessCallType.SystemUser ? S.Login : S.UserName())
                };
            case LeftFunctionCall lf: return $"tsql_left({E(lf.Parameters[0], sc)}, {E(lf.Parameters[1], sc)})";
            case RightFunctionCall rf: return $"tsql_right({E(rf.Parameters[0], sc)}, {E(rf.Parameters[1], sc)})";
            case FunctionCall fc: return Func(fc, sc);
            case IdentityFunctionCall: return "NULL";
        }
        throw new SqlErr(102, "Unsupported expression " + e?.GetType().Name, 15);
    }

    /// <summary>datetime to text without a style gives SQL Server's default form ('Dec 15 2024 10:03AM').</summary>
    string DefaultStyle(DataTypeReference target, ScalarExpression e, Scope sc)
    {
        var tt = DataType(target, true); var te = T(e, sc);
        return tt != null && tt.IsString && te != null && te.IsDate ? "0" : "-1";
    }

    /// <summary>An expression converted to the type of the other side of a comparison (dates, bits, guids given as text).</summary>
    string Coerce(ScalarExpression e, TypeInfo target, Scope sc)
    {
        string x = E(e, sc);
        if (target == null) return x;
        var te = T(e, sc);
        if (target.IsDate && (te == null || !te.IsDate)) return $"tsql_convert('DATETIME', {x}, -1)";
        if (target.T == SqlT.Bit && (te == null || te.IsString)) return $"tsql_convert('BIT', {x}, -1)";
        if (target.T == SqlT.Guid && (te == null || te.IsString)) return $"tsql_tryconvert('UNIQUEIDENTIFIER', {x}, -1)";
        return x;
    }

    static readonly HashSet<string> DatePartFuncs = new(StringComparer.OrdinalIgnoreCase) { "DATEADD", "DATEDIFF", "DATEPART", "DATENAME", "DATEDIFF_BIG" };

    string Func(FunctionCall fc, Scope sc)
    {
        string n = fc.FunctionName.Value;
        string N = n.ToUpperInvariant();
        var ps = fc.Parameters;
        if (fc.CallTarget != null && !(fc.CallTarget is MultiPartIdentifierCallTarget mt && mt.MultiPartIdentifier.Identifiers.Count == 1 && mt.MultiPartIdentifier.Identifiers[0].Value.Equals("sys", StringComparison.OrdinalIgnoreCase)))
            return Udf(n, ps, sc);
        string A(int i) => E(ps[i], sc);
        string All() => string.Join(", ", ps.Select(p => E(p, sc)));
        if (fc.OverClause != null) return Window(fc, sc);
        if (DatePartFuncs.Contains(N))
        {
            string part = ps[0] switch { ColumnReferenceExpression c => c.MultiPartIdentifier.Identifiers[^1].Value, StringLiteral sl => sl.Value, IdentifierLiteral il => il.Value, Literal l => l.Value, _ => "day" };
            return $"tsql_{N.ToLowerInvariant()}('{part}', " + string.Join(", ", ps.Skip(1).Select(p => E(p, sc))) + ")";
        }
        switch (N)
        {
            case "COUNT": case "COUNT_BIG":
                if (ps.Count == 1 && ps[0] is ColumnReferenceExpression c0 && c0.ColumnType == ColumnType.Wildcard) return "count(*)";
                return "count(" + (fc.UniqueRowFilter == UniqueRowFilter.Distinct ? "DISTINCT " : "") + A(0) + ")";
            case "SUM": case "AVG":
                {
                    var t = T(ps[0], sc);
                    string inner = (fc.UniqueRowFilter == UniqueRowFilter.Distinct ? "DISTINCT " : "") + A(0);
                    if (N == "AVG" && t != null && t.T is SqlT.Int or SqlT.BigInt or SqlT.SmallInt or SqlT.TinyInt) return $"CAST(avg({inner}) AS INTEGER)";
                    return N.ToLowerInvariant() + "(" + inner + ")";
                }
            case "MAX": case "MIN": return N.ToLowerInvariant() + "(" + A(0) + ")";
            case "ISNULL": return $"ifnull({A(0)}, {A(1)})";
            case "COALESCE": return "coalesce(" + All() + ")";
            case "NULLIF": return $"nullif({A(0)}, {A(1)})";
            case "GETDATE": case "SYSDATETIME": case "CURRENT_TIMESTAMP": return "tsql_getdate()";
            case "GETUTCDATE": case "SYSUTCDATETIME": return "tsql_getutcdate()";
            case "YEAR": case "MONTH": case "DAY": return $"tsql_datepart('{N}', {A(0)})";
            case "NEWID": return "tsql_newid()";
            case "SCOPE_IDENTITY": return P(S.ScopeIdentity);
            case "IDENT_CURRENT": return $"tsql_ident_current({A(0)})";
            case "ERROR_MESSAGE": return P(F.CaughtError?.Message);
            case "ERROR_NUMBER": return P(F.CaughtError == null ? null : (object)(long)F.CaughtError.Number);
            case "ERROR_SEVERITY": return P(F.CaughtError == null ? null : (object)(long)F.CaughtError.Class);
            case "ERROR_STATE": return P(F.CaughtError == null ? null : (object)(long)F.CaughtError.State);
            case "ERROR_LINE": return P(F.CaughtError == null ? null : (object)1L);
            case "ERROR_PROCEDURE": return P(F.CaughtError == null ? null : F.ProcName);
            case "CONCAT": return "(" + string.Join(" || ", ps.Select(p => $"ifnull(tsql_str({E(p, sc)}), '')")) + ")";
            case "CHOOSE": return $"tsql_choose({All()})";
            case "IIF": break;
            case "USER_NAME": case "CURRENT_USER": return P(S.UserName());
            case "SUSER_SNAME": case "SUSER_NAME": case "SYSTEM_USER": case "ORIGINAL_LOGIN": return ps.Count == 0 ? P(S.Login) : $"tsql_suser_sname({A(0)})";
            case "HOST_NAME": return P(S.Host);
            case "APP_NAME": return P(S.App);
            case "DB_NAME": return ps.Count == 0 ? P(S.Db) : $"tsql_db_name({A(0)})";
            case "DB_ID": return ps.Count == 0 ? $"tsql_db_id({P(S.Db)})" : $"tsql_db_id({A(0)})";
        }
        if (S.IsUserFunction(n) && !Funcs.Known.Contains(N)) return Udf(n, ps, sc);
        if (!Funcs.Known.Contains(N)) throw new SqlErr(195, $"'{n}' is not a recognized built-in function name.", 15);
        return "tsql_" + N.ToLowerInvariant() + "(" + All() + ")";
    }

    static readonly HashSet<string> WindowFuncs = new(StringComparer.OrdinalIgnoreCase) { "ROW_NUMBER", "RANK", "DENSE_RANK", "NTILE", "COUNT", "COUNT_BIG", "SUM", "AVG", "MIN", "MAX" };

    /// <summary>ROW_NUMBER()/RANK()/aggregates OVER (PARTITION BY ... ORDER BY ...): SQLite's own window functions.</summary>
    string Window(FunctionCall fc, Scope sc)
    {
        string n = fc.FunctionName.Value.ToUpperInvariant();
        if (!WindowFuncs.Contains(n)) throw new SqlErr(195, $"'{fc.FunctionName.Value}' is not a recognized built-in function name.", 15);
        var ov = fc.OverClause;
        if (n is "ROW_NUMBER" or "RANK" or "DENSE_RANK" or "NTILE" && ov.OrderByClause == null)
            throw new SqlErr(4112, $"The function '{fc.FunctionName.Value}' must have an OVER clause with ORDER BY.", 15);
        string call;
        if (n is "COUNT" or "COUNT_BIG")
            call = fc.Parameters.Count == 1 && fc.Parameters[0] is ColumnReferenceExpression c0 && c0.ColumnType == ColumnType.Wildcard ? "count(*)" : "count(" + E(fc.Parameters[0], sc) + ")";
        else call = n.ToLowerInvariant() + "(" + string.Join(", ", fc.Parameters.Select(p => E(p, sc))) + ")";
        var parts = new List<string>();
        if (ov.Partitions.Count > 0) parts.Add("PARTITION BY " + string.Join(", ", ov.Partitions.Select(p => E(p, sc))));
        if (ov.OrderByClause != null) parts.Add("ORDER BY " + string.Join(", ", ov.OrderByClause.OrderByElements.Select(o => E(o.Expression, sc) + (o.SortOrder == SortOrder.Descending ? " DESC" : ""))));
        return call + " OVER (" + string.Join(" ", parts) + ")";
    }

    string Udf(string name, IList<ScalarExpression> ps, Scope sc)
    {
        if (!S.IsUserFunction(name)) throw new SqlErr(4121, $"Cannot find either column \"dbo\" or the user-defined function or aggregate \"dbo.{name}\", or the name is ambiguous.", 16);
        return $"tsql_udf('{name.Replace("'", "''")}'" + string.Concat(ps.Select(p => ", " + E(p, sc))) + ")";
    }

    // ---------------- boolean expressions ----------------
    public string B(BooleanExpression b, Scope sc)
    {
        switch (b)
        {
            case BooleanBinaryExpression bb:
                return "(" + B(bb.FirstExpression, sc) + (bb.BinaryExpressionType == BooleanBinaryExpressionType.And ? " AND " : " OR ") + B(bb.SecondExpression, sc) + ")";
            case BooleanNotExpression n: return "(NOT " + B(n.Expression, sc) + ")";
            case BooleanParenthesisExpression p: return "(" + B(p.Expression, sc) + ")";
            case BooleanIsNullExpression isn: return "(" + E(isn.Expression, sc) + (isn.IsNot ? " IS NOT NULL)" : " IS NULL)");
            case BooleanComparisonExpression c:
                {
                    string op = c.ComparisonType switch
                    {
                        BooleanComparisonType.Equals => "=", BooleanComparisonType.GreaterThan => ">", BooleanComparisonType.LessThan => "<",
                        BooleanComparisonType.GreaterThanOrEqualTo => ">=", BooleanComparisonType.LessThanOrEqualTo => "<=",
                        BooleanComparisonType.NotLessThan => ">=", BooleanComparisonType.NotGreaterThan => "<=",
                        _ => "<>"
                    };
                    var ta = T(c.FirstExpression, sc); var tb = T(c.SecondExpression, sc);
                    string x = Coerce(c.FirstExpression, tb, sc), y = Coerce(c.SecondExpression, ta, sc);
                    bool numeric = ta != null && tb != null && (ta.IsNumeric || ta.IsDate) && (tb.IsNumeric || tb.IsDate);
                    if (!numeric)
                    {
                        // a number against text compares as numbers in T-SQL (text converted); else case-insensitive text
                        if (ta != null && ta.IsNumeric && (tb == null || tb.IsString) && !(c.SecondExpression is ColumnReferenceExpression)) y = $"tsql_num({y})";
                        else if (tb != null && tb.IsNumeric && (ta == null || ta.IsString) && !(c.FirstExpression is ColumnReferenceExpression)) x = $"tsql_num({x})";
                        return "(" + x + " " + op + " " + y + " COLLATE TSQL)";
                    }
                    return "(" + x + " " + op + " " + y + ")";
                }
            case LikePredicate lp:
                {
                    string s = $"tsql_like({E(lp.FirstExpression, sc)}, {E(lp.SecondExpression, sc)}" + (lp.EscapeExpression != null ? ", " + E(lp.EscapeExpression, sc) : "") + ")";
                    return lp.NotDefined ? "(NOT " + s + ")" : s;
                }
            case InPredicate ip:
                {
                    var t = T(ip.Expression, sc);
                    string lhs = E(ip.Expression, sc);
                    string rhs = ip.Subquery != null ? Query(ip.Subquery.QueryExpression, sc, out _) : string.Join(", ", ip.Values.Select(v => Coerce(v, t, sc)));
                    if (t == null || t.IsString) lhs += " COLLATE TSQL";
                    return "(" + lhs + (ip.NotDefined ? " NOT IN (" : " IN (") + rhs + "))";
                }
            case ExistsPredicate ex: return "EXISTS (" + Query(ex.Subquery.QueryExpression, sc, out _) + ")";
            case BooleanTernaryExpression bt:
                {
                    var t = T(bt.FirstExpression, sc);
                    string s = E(bt.FirstExpression, sc) + (t == null || t.IsString ? " COLLATE TSQL" : "") + " BETWEEN " + Coerce(bt.SecondExpression, t, sc) + " AND " + Coerce(bt.ThirdExpression, t, sc);
                    return bt.TernaryExpressionType == BooleanTernaryExpressionType.NotBetween ? "(NOT (" + s + "))" : "(" + s + ")";
                }
            case FullTextPredicate ft:
                {
                    // CONTAINS/FREETEXT: a case-insensitive substring search over the named columns
                    string term = E(ft.Value, sc);
                    var cols = ft.Columns.Select(c => E(c, sc)).ToList();
                    return "(" + string.Join(" OR ", cols.Select(c => $"tsql_fulltext({c}, {term})")) + ")";
                }
        }
        throw new SqlErr(102, "Unsupported condition " + b?.GetType().Name, 15);
    }
}
