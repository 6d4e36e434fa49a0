// Stands in for SQL Server: server-level work (databases, files, attach/detach, backup/restore, logins,
// users, KILL, configuration), the system procedures and the system views, all from the stand-in's own state.
using System.Text;
using System.Text.Json;
using System.Text.RegularExpressions;
using Microsoft.Data.Sqlite;
using Microsoft.SqlServer.TransactSql.ScriptDom;

namespace SqlServerStandIn;

public sealed partial class Session
{
    // ---------------- catalog functions ----------------
    public static long Hash(string s)
    {
        uint h = 2166136261;
        foreach (char c in s.ToUpperInvariant()) { h ^= c; h *= 16777619; }
        return (h & 0x3FFFFFFF) + 1000;
    }

    List<(string name, string type, long id, string created)> Objects()
    {
        EnsureMeta();
        var res = new List<(string, string, long, string)>();
        using (var cmd = DbConn.CreateCommand())
        {
            cmd.CommandText = "SELECT name, type FROM sqlite_master WHERE type IN ('table','view') AND name NOT LIKE '\\_\\_%' ESCAPE '\\' AND name NOT LIKE 'sqlite_%'";
            using var r = cmd.ExecuteReader();
            while (r.Read()) res.Add((r.GetString(0), r.GetString(1) == "table" ? "U" : "V", Hash(r.GetString(0)), Server.FindDb(Db)?.Created));
        }
        using (var cmd = DbConn.CreateCommand())
        {
            cmd.CommandText = "SELECT name, type, created FROM __modules";
            using var r = cmd.ExecuteReader();
            while (r.Read()) res.Add((r.GetString(0), r.GetString(1), Hash(r.GetString(0)), r.IsDBNull(2) ? null : r.GetString(2)));
        }
        return res;
    }

    public object ObjectId(string name)
    {
        var parts = SplitName(name);
        string n = parts.Last();
        if (n.StartsWith("#")) return Scalar("SELECT 1 FROM sqlite_temp_master WHERE name = $n COLLATE NOCASE", new() { ["$n"] = n }) != null ? Hash("#" + n) : null;
        if (parts.Count >= 3 && parts[^3].Length > 0 && !parts[^3].Equals(Db, StringComparison.OrdinalIgnoreCase))
        {
            var saved = Db;
            if (Server.FindDb(parts[^3]) == null) return null;
            try { Db = Server.FindDb(parts[^3]).Name; return ObjectId(n); } finally { Db = saved; }
        }
        var o = Objects().FirstOrDefault(x => x.name.Equals(n, StringComparison.OrdinalIgnoreCase));
        return o.name == null ? null : o.id;
    }

    public object ObjectName(long id) => Objects().FirstOrDefault(x => x.id == id).name;

    public object ObjectProperty(long id, string prop)
    {
        var o = Objects().FirstOrDefault(x => x.id == id);
        if (o.name == null) return null;
        var db = Server.FindDb(Db);
        return prop.ToLowerInvariant() switch
        {
            "isusertable" => o.type == "U" ? 1L : 0L,
            "istable" => o.type == "U" ? 1L : 0L,
            "isview" => o.type == "V" ? 1L : 0L,
            "isprocedure" => o.type == "P" ? 1L : 0L,
            "isscalarfunction" => o.type == "FN" ? 1L : 0L,
            "istablefunction" => o.type is "IF" or "TF" ? 1L : 0L,
            "isinlinefunction" => o.type == "IF" ? 1L : 0L,
            "ismsshipped" => 0L,
            "tablehasidentity" => IdentityCol(o.name) != null ? 1L : 0L,
            "tablefulltextchangetrackingon" => db != null && db.FullTextTracking.TryGetValue(o.name, out var t) && !t.Equals("OFF", StringComparison.OrdinalIgnoreCase) ? 1L : 0L,
            "tablehasactivefulltextindex" or "tablefulltextbackgroundupdateindexon" => db != null && db.FullTextTracking.TryGetValue(o.name, out var t2) && t2.Equals("AUTO", StringComparison.OrdinalIgnoreCase) ? 1L : (db != null && db.FullTextTracking.ContainsKey(o.name) ? 1L : 0L),
            "tablefulltextpopulatestatus" => 0L,
            "ownerid" or "schemaid" => 1L,
            _ => null
        };
    }

    public object ColLength(string table, string col)
    {
        var cols = TableCols(Tr.Q(SplitName(table).Last()));
        var c = cols.FirstOrDefault(x => x.Name.Equals(col, StringComparison.OrdinalIgnoreCase));
        if (c.Name == null) return null;
        var t = c.T; if (t == null) return 8L;
        return t.T switch { SqlT.Int => 4L, SqlT.BigInt => 8L, SqlT.SmallInt => 2L, SqlT.TinyInt or SqlT.Bit => 1L, SqlT.Guid => 16L, SqlT.DateTime => 8L, SqlT.Date => 3L, SqlT.Float => 8L,
            SqlT.NVarChar or SqlT.NChar => t.Len < 0 ? -1L : t.Len * 2L, SqlT.Text or SqlT.NText or SqlT.Image => 16L, _ => t.Len < 0 ? -1L : (long)t.Len };
    }

    // ---------------- system views ----------------
    static readonly Dictionary<string, string> SysViewCols = new(StringComparer.OrdinalIgnoreCase)
    {
        ["databases"] = "name NVARCHAR(128), database_id INT, source_database_id INT, owner_sid VARBINARY(85), create_date DATETIME, compatibility_level TINYINT, collation_name NVARCHAR(128), user_access TINYINT, user_access_desc NVARCHAR(60), is_read_only BIT, state TINYINT, state_desc NVARCHAR(60), recovery_model TINYINT, recovery_model_desc NVARCHAR(60), is_fulltext_enabled BIT",
        ["sysdatabases"] = "name NVARCHAR(128), dbid SMALLINT, sid VARBINARY(85), mode SMALLINT, status INT, status2 INT, crdate DATETIME, reserved DATETIME, category INT, cmptlevel TINYINT, filename NVARCHAR(260), version SMALLINT",
        ["master_files"] = "database_id INT, file_id INT, file_guid UNIQUEIDENTIFIER, type TINYINT, type_desc NVARCHAR(60), data_space_id INT, name NVARCHAR(128), physical_name NVARCHAR(260), state TINYINT, state_desc NVARCHAR(60), size INT, max_size INT, growth INT, is_read_only BIT",
        ["database_files"] = "file_id INT, file_guid UNIQUEIDENTIFIER, type TINYINT, type_desc NVARCHAR(60), data_space_id INT, name NVARCHAR(128), physical_name NVARCHAR(260), state TINYINT, state_desc NVARCHAR(60), size INT, max_size INT, growth INT",
        ["sysfiles"] = "fileid SMALLINT, groupid SMALLINT, size INT, maxsize INT, growth INT, status INT, perf INT, name NVARCHAR(128), filename NVARCHAR(260)",
        ["sysprocesses"] = "spid SMALLINT, kpid SMALLINT, blocked SMALLINT, waittype BINARY(2), waittime BIGINT, lastwaittype NCHAR(32), dbid SMALLINT, uid SMALLINT, cpu INT, physical_io BIGINT, memusage INT, login_time DATETIME, last_batch DATETIME, ecid SMALLINT, open_tran SMALLINT, status NCHAR(30), sid BINARY(86), hostname NCHAR(128), program_name NCHAR(128), hostprocess NCHAR(10), cmd NCHAR(16), nt_domain NCHAR(128), nt_username NCHAR(128), net_address NCHAR(12), net_library NCHAR(12), loginame NCHAR(128)",
        ["dm_exec_sessions"] = "session_id SMALLINT, login_time DATETIME, host_name NVARCHAR(128), program_name NVARCHAR(128), login_name NVARCHAR(128), status NVARCHAR(30), database_id SMALLINT, is_user_process BIT",
        ["sysobjects"] = "name NVARCHAR(128), id INT, xtype CHAR(2), uid SMALLINT, info SMALLINT, status INT, parent_obj INT, crdate DATETIME, type CHAR(2), userstat SMALLINT, sysstat SMALLINT, category INT",
        ["objects"] = "name NVARCHAR(128), object_id INT, principal_id INT, schema_id INT, parent_object_id INT, type CHAR(2), type_desc NVARCHAR(60), create_date DATETIME, modify_date DATETIME, is_ms_shipped BIT, is_published BIT, is_schema_published BIT",
        ["columns"] = "object_id INT, name NVARCHAR(128), column_id INT, system_type_id TINYINT, user_type_id INT, max_length SMALLINT, precision TINYINT, scale TINYINT, is_nullable BIT, is_identity BIT, is_computed BIT",
        ["syscolumns"] = "name NVARCHAR(128), id INT, xtype TINYINT, length SMALLINT, colid SMALLINT, isnullable INT",
        ["server_principals"] = "name NVARCHAR(128), principal_id INT, sid VARBINARY(85), type CHAR(1), type_desc NVARCHAR(60), is_disabled BIT, create_date DATETIME, modify_date DATETIME, default_database_name NVARCHAR(128), default_language_name NVARCHAR(128)",
        ["syslogins"] = "name NVARCHAR(128), loginname NVARCHAR(128), dbname NVARCHAR(128), sysadmin INT, isntname INT, createdate DATETIME, password NVARCHAR(128), hasaccess INT, denylogin INT",
        ["database_principals"] = "name NVARCHAR(128), principal_id INT, type CHAR(1), type_desc NVARCHAR(60), default_schema_name NVARCHAR(128), create_date DATETIME, owning_principal_id INT, is_fixed_role BIT",
        ["sysusers"] = "uid SMALLINT, name NVARCHAR(128), islogin INT, issqluser INT, isntuser INT, hasdbaccess INT",
        ["database_role_members"] = "role_principal_id INT, member_principal_id INT",
        ["fulltext_document_types"] = "document_type NVARCHAR(256), class_id UNIQUEIDENTIFIER, path NVARCHAR(260), version NVARCHAR(256), manufacturer NVARCHAR(256)",
        ["fulltext_catalogs"] = "fulltext_catalog_id INT, name NVARCHAR(128), path NVARCHAR(260), is_default BIT, is_accent_sensitivity_on BIT",
        ["fulltext_indexes"] = "object_id INT, unique_index_id INT, fulltext_catalog_id INT, is_enabled BIT, change_tracking_state CHAR(1), change_tracking_state_desc NVARCHAR(60)",
        ["configurations"] = "configuration_id INT, name NVARCHAR(35), value INT, minimum INT, maximum INT, value_in_use INT, description NVARCHAR(255), is_dynamic BIT, is_advanced BIT",
        ["schemas"] = "name NVARCHAR(128), schema_id INT, principal_id INT",
        ["tables_is"] = "TABLE_CATALOG NVARCHAR(128), TABLE_SCHEMA NVARCHAR(128), TABLE_NAME NVARCHAR(128), TABLE_TYPE VARCHAR(10)",
        ["columns_is"] = "TABLE_CATALOG NVARCHAR(128), TABLE_SCHEMA NVARCHAR(128), TABLE_NAME NVARCHAR(128), COLUMN_NAME NVARCHAR(128), ORDINAL_POSITION INT, COLUMN_DEFAULT NVARCHAR(4000), IS_NULLABLE VARCHAR(3), DATA_TYPE NVARCHAR(128), CHARACTER_MAXIMUM_LENGTH INT, NUMERIC_PRECISION TINYINT, NUMERIC_SCALE INT",
        ["routines_is"] = "SPECIFIC_NAME NVARCHAR(128), ROUTINE_CATALOG NVARCHAR(128), ROUTINE_SCHEMA NVARCHAR(128), ROUTINE_NAME NVARCHAR(128), ROUTINE_TYPE NVARCHAR(20), DATA_TYPE NVARCHAR(128), ROUTINE_DEFINITION NVARCHAR(4000), CREATED DATETIME, LAST_ALTERED DATETIME",
    };

    static readonly Dictionary<string, string> SysAliases = new(StringComparer.OrdinalIgnoreCase)
    {
        ["all_objects"] = "objects", ["tables"] = "objects", ["views"] = "objects", ["procedures"] = "objects", ["all_columns"] = "columns",
        ["sql_logins"] = "server_principals", ["system_objects"] = "objects"
    };

    public string SysView(string schema, string name)
    {
        string key;
        if (schema != null && schema.Equals("INFORMATION_SCHEMA", StringComparison.OrdinalIgnoreCase))
        {
            key = name.ToUpperInvariant() switch { "TABLES" => "tables_is", "VIEWS" => "tables_is", "COLUMNS" => "columns_is", "ROUTINES" => "routines_is", _ => null };
            if (key == null) return null;
        }
        else
        {
            bool sys = schema != null && schema.Equals("sys", StringComparison.OrdinalIgnoreCase);
            string k = SysAliases.TryGetValue(name, out var al) ? al : name;
            if (!SysViewCols.ContainsKey(k) || k.EndsWith("_is")) return null;
            if (!sys && !name.StartsWith("sys", StringComparison.OrdinalIgnoreCase)) return null;
            if (!sys && TableExists(name)) return null;
            key = k.ToLowerInvariant();
        }
        string tmp = "__sv_" + name.ToLowerInvariant() + (schema != null && schema.Equals("INFORMATION_SCHEMA", StringComparison.OrdinalIgnoreCase) ? "_is" : "");
        var cols = SysViewCols[key];
        Run($"DROP TABLE IF EXISTS temp.{Tr.Q(tmp)}", null);
        Run($"CREATE TEMP TABLE {Tr.Q(tmp)} ({Regex.Replace(cols, @"(N?VARCHAR\(\d+\)|N?CHAR\(\d+\))", "$1 COLLATE TSQL")})", null);
        InvalidateCols();
        var rows = SysRows(key, name.ToLowerInvariant(), schema);
        int ncol = cols.Split(',').Length;
        string ins = $"INSERT INTO temp.{Tr.Q(tmp)} VALUES ({string.Join(", ", Enumerable.Range(0, ncol).Select(i => "$p" + i))})";
        using var cmd = DbConn.CreateCommand();
        cmd.CommandText = ins;
        var ps = Enumerable.Range(0, ncol).Select(i => cmd.Parameters.Add("$p" + i, SqliteType.Text)).ToArray();
        int nrows = 0;
        foreach (var r in rows)
        {
            for (int i = 0; i < ncol; i++) { var v = i < r.Length ? r[i] : null; ps[i].SqliteType = v is long ? SqliteType.Integer : v is byte[] ? SqliteType.Blob : v is double ? SqliteType.Real : SqliteType.Text; ps[i].Value = v ?? DBNull.Value; }
            cmd.ExecuteNonQuery(); nrows++;
        }
        if (Trace) Console.Error.WriteLine($"[trace] {tmp}: {nrows} rows");
        return "temp." + Tr.Q(tmp);
    }

    static string TypeDesc(string t) => t switch { "U" => "USER_TABLE", "V" => "VIEW", "P" => "SQL_STORED_PROCEDURE", "FN" => "SQL_SCALAR_FUNCTION", "IF" => "SQL_INLINE_TABLE_VALUED_FUNCTION", "TF" => "SQL_TABLE_VALUED_FUNCTION", _ => t };

    IEnumerable<object[]> SysRows(string key, string name, string schema)
    {
        var dbs = Server.State.Databases.ToList();
        switch (key)
        {
            case "databases":
                foreach (var d in dbs)
                    yield return new object[] { d.Name, d.Id, null, null, d.Created, (long)d.Compat, d.Collation, d.UserAccess == "MULTI_USER" ? 0L : d.UserAccess == "SINGLE_USER" ? 1L : 2L, d.UserAccess, 0L,
                        d.State switch { "ONLINE" => 0L, "RESTORING" => 1L, _ => 6L }, d.State, d.Recovery == "FULL" ? 1L : d.Recovery == "BULK_LOGGED" ? 2L : 3L, d.Recovery, 1L };
                break;
            case "sysdatabases":
                foreach (var d in dbs)
                    yield return new object[] { d.Name, d.Id, null, 0L, d.State == "OFFLINE" ? 512L : d.State == "RESTORING" ? 32L : 65544L, 1090520064L, d.Created, d.Created, 0L, (long)d.Compat, d.DataFile, 904L };
                break;
            case "master_files":
                foreach (var d in dbs)
                {
                    long id = 1;
                    foreach (var fl in d.Files) yield return FileRow(d, fl, id++, true);
                }
                break;
            case "database_files":
                {
                    var d = Server.FindDb(Db); long id = 1;
                    foreach (var fl in d.Files) yield return FileRow(d, fl, id++, false);
                    break;
                }
            case "sysfiles":
                {
                    var d = Server.FindDb(Db); long id = 1;
                    foreach (var fl in d.Files.Where(x => x.Type != "FILESTREAM"))
                        yield return new object[] { id++, fl.Type == "ROWS" ? 1L : 0L, FileSize(fl.Path) / 8192, -1L, 10L, fl.Type == "LOG" ? 1048642L : 2L, 0L, fl.Name, fl.Path };
                    break;
                }
            case "sysprocesses":
                foreach (var s in Server.Sessions())
                    yield return new object[] { (long)s.Spid, 0L, 0L, null, 0L, "", Server.FindDb(s.Db)?.Id ?? 1L, 1L, 0L, 0L, 0L, Conv.DateStr(s.LoginTime), Conv.DateStr(s.LastBatch), 0L, (long)s.TranCount,
                        s.Status, null, s.Host, s.App, "", s.LastCmd, "", "", "", "TCP/IP", s.Login };
                break;
            case "dm_exec_sessions":
                foreach (var s in Server.Sessions())
                    yield return new object[] { (long)s.Spid, Conv.DateStr(s.LoginTime), s.Host, s.App, s.Login, s.Status, Server.FindDb(s.Db)?.Id ?? 1L, 1L };
                break;
            case "sysobjects":
                foreach (var o in Objects())
                    yield return new object[] { o.name, o.id, o.type, 1L, 0L, 0L, 0L, o.created, o.type, 0L, 0L, 0L };
                break;
            case "objects":
                {
                    string filter = name switch { "tables" => "U", "views" => "V", "procedures" => "P", _ => null };
                    foreach (var o in Objects())
                        if (filter == null || o.type == filter)
                            yield return new object[] { o.name, o.id, null, 1L, 0L, o.type, TypeDesc(o.type), o.created, o.created, 0L, 0L, 0L };
                    break;
                }
            case "columns":
            case "syscolumns":
                foreach (var o in Objects().Where(x => x.type is "U" or "V"))
                {
                    var cols = TableCols(Tr.Q(o.name)); long i = 1;
                    string ident = o.type == "U" ? IdentityCol(o.name) : null;
                    foreach (var c in cols)
                    {
                        long len = c.T == null ? 8 : c.T.Len < 0 ? -1 : c.T.T is SqlT.NVarChar or SqlT.NChar ? c.T.Len * 2 : c.T.Len;
                        if (key == "columns") yield return new object[] { o.id, c.Name, i++, 0L, 0L, len, (long)(c.T?.Prec ?? 0), (long)(c.T?.Scale ?? 0), 1L, c.Name.Equals(ident, StringComparison.OrdinalIgnoreCase) ? 1L : 0L, 0L };
                        else yield return new object[] { c.Name, o.id, 0L, len, i++, 1L };
                    }
                }
                break;
            case "server_principals":
                foreach (var l in Server.State.Logins)
                    yield return new object[] { l.Name, Hash(l.Name) % 1000 + 256, null, "S", "SQL_LOGIN", l.Disabled ? 1L : 0L, l.Created, l.Created, l.DefaultDb, "us_english" };
                if (name != "sql_logins")
                    foreach (var r in new[] { "sysadmin", "securityadmin", "serveradmin", "setupadmin", "processadmin", "diskadmin", "dbcreator", "bulkadmin", "public" })
                        yield return new object[] { r, (long)(3 + Array.IndexOf(new[] { "sysadmin", "securityadmin", "serveradmin", "setupadmin", "processadmin", "diskadmin", "dbcreator", "bulkadmin", "public" }, r)), null, "R", "SERVER_ROLE", 0L, null, null, null, null };
                break;
            case "syslogins":
                foreach (var l in Server.State.Logins)
                    yield return new object[] { l.Name, l.Name, l.DefaultDb, Server.IsSrvRoleMember(l.Name, "sysadmin"), 0L, l.Created, null, 1L, 0L };
                break;
            case "database_principals":
            case "sysusers":
                {
                    var d = Server.FindDb(Db);
                    var users = new List<string> { "dbo", "guest" }; users.AddRange(d.Users.Keys.Where(u => !users.Contains(u, StringComparer.OrdinalIgnoreCase)));
                    foreach (var u in users)
                        yield return key == "sysusers" ? new object[] { Hash(u) % 1000 + 5, u, 1L, 1L, 0L, 1L } : new object[] { u, Hash(u) % 1000 + 5, "S", "SQL_USER", "dbo", d.Created, null, 0L };
                    if (key == "database_principals")
                        foreach (var r in d.RoleMembers.Keys.Union(new[] { "db_owner", "db_datareader", "db_datawriter", "public" }, StringComparer.OrdinalIgnoreCase))
                            yield return new object[] { r, Hash(r) % 1000 + 16384, "R", "DATABASE_ROLE", null, d.Created, 1L, 1L };
                    break;
                }
            case "database_role_members":
                {
                    var d = Server.FindDb(Db);
                    foreach (var kv in d.RoleMembers) foreach (var m in kv.Value) yield return new object[] { Hash(kv.Key) % 1000 + 16384, Hash(m) % 1000 + 5 };
                    break;
                }
            case "fulltext_document_types":
                // the stand-in's full-text search reads plain text content
                foreach (var ext in new[] { ".txt", ".text", ".htm", ".html", ".xml", ".csv", ".log" })
                    yield return new object[] { ext, "00000000-0000-0000-0000-000000000000", "", "1.0", "SQL Server stand-in" };
                break;
            case "fulltext_catalogs":
                {
                    var d = Server.FindDb(Db); long i = 5;
                    foreach (var c in d.FullTextCatalogs) yield return new object[] { i++, c, null, 1L, 0L };
                    break;
                }
            case "fulltext_indexes":
                {
                    var d = Server.FindDb(Db);
                    foreach (var kv in d.FullTextTracking)
                        yield return new object[] { Hash(kv.Key), 1L, 5L, 1L, kv.Value.ToUpperInvariant() switch { "AUTO" => "A", "MANUAL" => "M", _ => "O" }, kv.Value.ToUpperInvariant() };
                    break;
                }
            case "configurations":
                {
                    long i = 1;
                    foreach (var kv in Server.State.Config)
                        yield return new object[] { i++, kv.Key, kv.Value, 0L, 2147483647L, Server.State.ConfigInUse.GetValueOrDefault(kv.Key, kv.Value), kv.Key, 1L, 0L };
                    break;
                }
            case "schemas":
                yield return new object[] { "dbo", 1L, 1L }; yield return new object[] { "sys", 4L, 4L }; yield return new object[] { "INFORMATION_SCHEMA", 3L, 3L };
                break;
            case "tables_is":
                foreach (var o in Objects().Where(x => x.type is "U" or "V"))
                    if (name != "views" || o.type == "V")
                        yield return new object[] { Db, "dbo", o.name, o.type == "U" ? "BASE TABLE" : "VIEW" };
                break;
            case "columns_is":
                foreach (var o in Objects().Where(x => x.type is "U" or "V"))
                {
                    long i = 1;
                    foreach (var c in TableCols(Tr.Q(o.name)))
                        yield return new object[] { Db, "dbo", o.name, c.Name, i++, null, "YES", c.T == null ? "sql_variant" : (c.T.T == SqlT.Guid ? "uniqueidentifier" : c.T.T.ToString().ToLowerInvariant()),
                            c.T != null && (c.T.IsString || c.T.IsBinary) ? (long)c.T.Len : null, c.T != null && c.T.IsNumeric ? (long)c.T.Prec : null, c.T != null && c.T.IsNumeric ? (long)c.T.Scale : null };
                }
                break;
            case "routines_is":
                {
                    EnsureMeta();
                    var rs = ReadResult("SELECT name, type, definition, created FROM __modules", null, null, new Frame());
                    foreach (var r in rs.Rows)
                        yield return new object[] { r[0], Db, "dbo", r[0], Conv.Str(r[1]) == "P" ? "PROCEDURE" : "FUNCTION", null, Conv.Str(r[2]) is string def && def.Length > 4000 ? def[..4000] : r[2], r[3], r[3] };
                    break;
                }
        }
    }

    static long FileSize(string p)
    {
        try { if (File.Exists(p)) return new FileInfo(p).Length; if (Directory.Exists(p)) return Directory.EnumerateFiles(p, "*", SearchOption.AllDirectories).Sum(f => new FileInfo(f).Length); } catch { }
        return 0;
    }

    static object[] FileRow(DbInfo d, DbFile fl, long id, bool withDb)
    {
        long type = fl.Type switch { "ROWS" => 0L, "LOG" => 1L, _ => 2L };
        string state = d.State == "ONLINE" ? "ONLINE" : d.State;
        var row = new List<object>();
        if (withDb) row.Add(d.Id);
        row.AddRange(new object[] { id, null, type, fl.Type, fl.Type == "LOG" ? 0L : 1L, fl.Name, fl.Path, 0L, state, Math.Max(1, FileSize(fl.Path) / 8192), -1L, 10L });
        if (withDb) row.Add(0L);
        return row.ToArray();
    }

    // ---------------- server statements ----------------
    static string LitVal(Literal l) => l?.Value;
    string ValueOf(ScalarExpression e, Frame f) => Conv.Str(Eval(e, f));
    string IdOrValue(IdentifierOrValueExpression iv, Frame f) => iv?.Identifier?.Value ?? (iv?.ValueExpression != null ? ValueOf(iv.ValueExpression, f) : null);

    bool ServerStatement(TSqlStatement st, Frame f)
    {
        switch (st)
        {
            case CreateDatabaseStatement cd: CreateDatabase(cd, f); return true;
            case DropDatabaseStatement dd:
                foreach (var n in dd.Databases) DropDatabase(n.Value, dd.IsIfExists);
                return true;
            case AlterDatabaseSetStatement ads: AlterDatabaseSet(ads); return true;
            case AlterDatabaseAddFileGroupStatement afg:
                {
                    var d = DbOf(afg.DatabaseName, afg.UseCurrent);
                    if (d.FileGroups.Contains(afg.FileGroup.Value, StringComparer.OrdinalIgnoreCase)) throw new SqlErr(1719, $"FILESTREAM data cannot be placed on an empty filegroup.", 16);
                    d.FileGroups.Add(afg.FileGroup.Value + (afg.ContainsFileStream ? "|FILESTREAM" : ""));
                    Server.Save(); return true;
                }
            case AlterDatabaseAddFileStatement af:
                {
                    var d = DbOf(af.DatabaseName, af.UseCurrent);
                    foreach (var fd in af.FileDeclarations)
                    {
                        var (ln, path) = FileDecl(fd, f);
                        bool fs = af.FileGroup != null && d.FileGroups.Any(g => g.StartsWith(af.FileGroup.Value + "|FILESTREAM", StringComparison.OrdinalIgnoreCase));
                        if (d.Files.Any(x => x.Name.Equals(ln, StringComparison.OrdinalIgnoreCase))) throw new SqlErr(1828, $"The logical file name \"{ln}\" is already in use. Choose a different name.", 16);
                        if (fs) { if (Directory.Exists(path) && Directory.EnumerateFileSystemEntries(path).Any()) throw new SqlErr(5170, $"Cannot create file '{path}' because it already exists. Change the file path or the file name, and retry the operation.", 16); Directory.CreateDirectory(path); }
                        else if (!File.Exists(path)) File.WriteAllText(path, af.IsLog ? "log\n" : "data\n");
                        d.Files.Add(new DbFile { Name = ln, Path = path, Type = af.IsLog ? "LOG" : fs ? "FILESTREAM" : "ROWS2", FileGroup = af.FileGroup?.Value ?? "PRIMARY" });
                    }
                    WriteDbInfo(d);
                    Server.Save(); return true;
                }
            case AlterDatabaseModifyFileStatement mf:
                {
                    var d = DbOf(mf.DatabaseName, mf.UseCurrent);
                    var (ln, path) = FileDecl(mf.FileDeclaration, f);
                    var file = d.Files.FirstOrDefault(x => x.Name.Equals(ln, StringComparison.OrdinalIgnoreCase)) ?? throw new SqlErr(5041, $"MODIFY FILE failed. File '{ln}' does not exist.", 16);
                    if (path != null) { file.Path = path; Out.Message(false, 5058, $"The file \"{ln}\" has been modified in the system catalog. The new path will be used the next time the database is started.", 0); }
                    Server.Save(); return true;
                }
            case AlterDatabaseModifyNameStatement mn:
                {
                    var d = DbOf(mn.DatabaseName, mn.UseCurrent);
                    if (Server.FindDb(mn.NewDatabaseName.Value) != null) throw new SqlErr(1801, $"Database '{mn.NewDatabaseName.Value}' already exists. Choose a different database name.", 16);
                    foreach (var s in Server.Sessions()) if (s.Db.Equals(d.Name, StringComparison.OrdinalIgnoreCase)) s.Db = mn.NewDatabaseName.Value;
                    foreach (var s in Server.Sessions()) s.CloseDb(d.Name);
                    d.Name = mn.NewDatabaseName.Value; Server.Save();
                    Out.Message(false, 5022, $"The database name '{d.Name}' has been set.", 0); return true;
                }
            case AlterDatabaseCollateStatement ac: { var d = DbOf(ac.DatabaseName, ac.UseCurrent); d.Collation = ac.Collation.Value; Server.Save(); return true; }
            case AlterDatabaseStatement: return true;
            case BackupDatabaseStatement bk: Abnormally("BACKUP DATABASE", f, () => Backup(bk, f)); return true;
            case BackupTransactionLogStatement: Out.Message(false, 3014, "BACKUP LOG successfully processed 0 pages in 0.001 seconds (0.000 MB/sec).", 0); return true;
            case RestoreStatement rs:
                Abnormally(rs.Kind switch { RestoreStatementKind.VerifyOnly => "VERIFY DATABASE", RestoreStatementKind.FileListOnly => "RESTORE FILELIST", RestoreStatementKind.HeaderOnly => "RESTORE HEADERONLY", _ => "RESTORE DATABASE" }, f, () => Restore(rs, f));
                return true;
            case KillStatement k: Kill((int)(Conv.ToLong(Eval(k.Parameter, f)) ?? 0)); return true;
            case CreateLoginStatement cl:
                {
                    if (Server.FindLogin(cl.Name.Value) != null) throw new SqlErr(15025, $"The server principal '{cl.Name.Value}' already exists.", 16);
                    if (cl.Source is not PasswordCreateLoginSource ps) throw new SqlErr(15401, $"Windows NT user or group '{cl.Name.Value}' not found. Check the name again.", 16);
                    var l = new LoginInfo { Name = cl.Name.Value, Password = LitVal(ps.Password) };
                    foreach (var o in ps.Options) if (o is IdentifierPrincipalOption ip && o.OptionKind == PrincipalOptionKind.DefaultDatabase) l.DefaultDb = ip.Identifier.Value;
                    lock (Server.State) Server.State.Logins.Add(l);
                    Server.Save(); return true;
                }
            case AlterLoginOptionsStatement al:
                {
                    var l = Server.FindLogin(al.Name.Value) ?? throw new SqlErr(15151, $"Cannot alter the login '{al.Name.Value}', because it does not exist or you do not have permission.", 16);
                    foreach (var o in al.Options)
                    {
                        if (o is PasswordAlterPrincipalOption pw)
                        {
                            if (pw.OldPassword != null && pw.OldPassword.Value != l.Password) throw new SqlErr(15151, $"Cannot alter the login '{l.Name}', because it does not exist or you do not have permission.", 16);
                            l.Password = pw.Password.Value;
                        }
                        else if (o is IdentifierPrincipalOption ip && o.OptionKind == PrincipalOptionKind.DefaultDatabase) l.DefaultDb = ip.Identifier.Value;
                        else if (o is IdentifierPrincipalOption ip2 && o.OptionKind == PrincipalOptionKind.Name) l.Name = ip2.Identifier.Value;
                    }
                    Server.Save(); return true;
                }
            case AlterLoginEnableDisableStatement ae:
                {
                    var l = Server.FindLogin(ae.Name.Value) ?? throw new SqlErr(15151, $"Cannot alter the login '{ae.Name.Value}', because it does not exist or you do not have permission.", 16);
                    l.Disabled = !ae.IsEnable; Server.Save(); return true;
                }
            case DropLoginStatement dl:
                {
                    var l = Server.FindLogin(dl.Name.Value);
                    if (l == null) { if (dl.IsIfExists) return true; throw new SqlErr(15151, $"Cannot drop the login '{dl.Name.Value}', because it does not exist or you do not have permission.", 16); }
                    if (Server.Sessions().Any(s => s.Login.Equals(l.Name, StringComparison.OrdinalIgnoreCase) && s != this)) throw new SqlErr(15434, $"Could not drop login '{l.Name}' as the user is currently logged in.", 16);
                    lock (Server.State) Server.State.Logins.Remove(l);
                    Server.Save(); return true;
                }
            case CreateUserStatement cu:
                {
                    var d = Server.FindDb(Db);
                    string login = cu.UserLoginOption?.Identifier?.Value ?? cu.Name.Value;
                    if (d.Users.ContainsKey(cu.Name.Value) || cu.Name.Value.Equals("dbo", StringComparison.OrdinalIgnoreCase)) throw new SqlErr(15023, $"User, group, or role '{cu.Name.Value}' already exists in the current database.", 16);
                    if (Server.FindLogin(login) == null) throw new SqlErr(15007, $"'{login}' is not a valid login or you do not have permission.", 16);
                    if (d.Users.Values.Any(v => v.Equals(login, StringComparison.OrdinalIgnoreCase))) throw new SqlErr(15063, "The login already has an account under a different user name.", 16);
                    d.Users[cu.Name.Value] = login; Server.Save(); return true;
                }
            case DropUserStatement du:
                {
                    var d = Server.FindDb(Db);
                    if (!d.Users.Remove(du.Name.Value) && !du.IsIfExists) throw new SqlErr(15151, $"Cannot drop the user '{du.Name.Value}', because it does not exist or you do not have permission.", 16);
                    foreach (var m in d.RoleMembers.Values) m.RemoveAll(x => x.Equals(du.Name.Value, StringComparison.OrdinalIgnoreCase));
                    Server.Save(); return true;
                }
            case AlterServerRoleStatement asr:
                if (asr.Action is AddMemberAlterRoleAction am1) AddSrvRole(am1.Member.Value, asr.Name.Value);
                else if (asr.Action is DropMemberAlterRoleAction dm1) Server.FindLogin(dm1.Member.Value)?.Roles.RemoveAll(r => r.Equals(asr.Name.Value, StringComparison.OrdinalIgnoreCase));
                Server.Save(); return true;
            case AlterRoleStatement ar:
                if (ar.Action is AddMemberAlterRoleAction am2) AddDbRole(ar.Name.Value, am2.Member.Value);
                else if (ar.Action is DropMemberAlterRoleAction dm2) { var d = Server.FindDb(Db); if (d.RoleMembers.TryGetValue(ar.Name.Value, out var l)) l.RemoveAll(x => x.Equals(dm2.Member.Value, StringComparison.OrdinalIgnoreCase)); }
                Server.Save(); return true;
            case CreateRoleStatement cr: { var d = Server.FindDb(Db); if (!d.RoleMembers.ContainsKey(cr.Name.Value)) d.RoleMembers[cr.Name.Value] = new(); Server.Save(); return true; }
            case CreateSchemaStatement: return true;
            case ReconfigureStatement:
                foreach (var kv in Server.State.Config) Server.State.ConfigInUse[kv.Key] = kv.Value;
                Server.InstallFilestreamLevel(Server.State.ConfigInUse.GetValueOrDefault("filestream_access_level"));
                Server.Save(); return true;
            case CreateFullTextCatalogStatement fc:
                {
                    var d = Server.FindDb(Db);
                    if (d.FullTextCatalogs.Contains(fc.Name.Value, StringComparer.OrdinalIgnoreCase)) throw new SqlErr(7689, $"Full-text catalog '{fc.Name.Value}' already exists.", 16);
                    d.FullTextCatalogs.Add(fc.Name.Value); Server.Save(); return true;
                }
            case CreateFullTextIndexStatement fi:
                {
                    var d = Server.FindDb(Db);
                    string text = Source.Substring(fi.StartOffset, fi.FragmentLength);
                    var m = Regex.Match(text, @"CHANGE_TRACKING\s*=?\s*(\w+)", RegexOptions.IgnoreCase);
                    d.FullTextTracking[fi.OnName.BaseIdentifier.Value] = m.Success ? m.Groups[1].Value.ToUpperInvariant() : "AUTO";
                    Server.Save(); return true;
                }
            case AlterFullTextIndexStatement afi:
                {
                    var d = Server.FindDb(Db);
                    string text = Source.Substring(afi.StartOffset, afi.FragmentLength);
                    var m = Regex.Match(text, @"CHANGE_TRACKING\s*=?\s*(\w+)", RegexOptions.IgnoreCase);
                    if (!d.FullTextTracking.ContainsKey(afi.OnName.BaseIdentifier.Value)) throw new SqlErr(7642, $"A full-text catalog or index does not exist on table or indexed view '{afi.OnName.BaseIdentifier.Value}'.", 16);
                    if (m.Success) d.FullTextTracking[afi.OnName.BaseIdentifier.Value] = m.Groups[1].Value.ToUpperInvariant();
                    Server.Save(); return true;
                }
            case AlterFullTextCatalogStatement afc:
                {
                    var d = Server.FindDb(Db);
                    if (!d.FullTextCatalogs.Contains(afc.Name.Value, StringComparer.OrdinalIgnoreCase)) throw new SqlErr(7641, $"Full-text catalog '{afc.Name.Value}' does not exist in database '{Db}' or user does not have permission to perform this action.", 16);
                    return true;
                }
            case DropFullTextIndexStatement dfi: { Server.FindDb(Db).FullTextTracking.Remove(dfi.TableName.BaseIdentifier.Value); Server.Save(); return true; }
            case DropFullTextCatalogStatement dfc: { Server.FindDb(Db).FullTextCatalogs.RemoveAll(c => c.Equals(dfc.Name.Value, StringComparison.OrdinalIgnoreCase)); Server.Save(); return true; }
        }
        return false;
    }

    DbInfo DbOf(Identifier id, bool current)
    {
        string n = current || id == null ? Db : id.Value;
        return Server.FindDb(n) ?? throw new SqlErr(5011, $"User does not have permission to alter database '{n}', the database does not exist, or the database is not in a state that allows access checks.", 14);
    }

    (string logical, string path) FileDecl(FileDeclaration fd, Frame f)
    {
        string ln = null, path = null;
        foreach (var o in fd.Options)
        {
            if (o is NameFileDeclarationOption n) ln = IdOrValue(n.LogicalFileName, f);
            else if (o is FileNameFileDeclarationOption fn) path = Server.NormPath(fn.OSFileName.Value);
        }
        return (ln, path);
    }

    void AddSrvRole(string login, string role)
    {
        var l = Server.FindLogin(login) ?? throw new SqlErr(15007, $"'{login}' is not a valid login or you do not have permission.", 16);
        if (!l.Roles.Contains(role, StringComparer.OrdinalIgnoreCase)) l.Roles.Add(role);
    }

    void AddDbRole(string role, string member)
    {
        var d = Server.FindDb(Db);
        if (!d.Users.ContainsKey(member) && !member.Equals("dbo", StringComparison.OrdinalIgnoreCase)) throw new SqlErr(15410, $"User or role '{member}' does not exist in this database.", 11);
        if (!d.RoleMembers.TryGetValue(role, out var list)) d.RoleMembers[role] = list = new();
        if (!list.Contains(member, StringComparer.OrdinalIgnoreCase)) list.Add(member);
    }

    // ---------------- databases ----------------
    void CheckSysadminOrCreator()
    {
        if (Server.IsSrvRoleMember(Login, "sysadmin") != 1L && Server.IsSrvRoleMember(Login, "dbcreator") != 1L)
            throw new SqlErr(262, "CREATE DATABASE permission denied in database 'master'.", 14);
    }

    void CreateDatabase(CreateDatabaseStatement cd, Frame f)
    {
        CheckSysadminOrCreator();
        string name = cd.DatabaseName.Value;
        if (Server.FindDb(name) != null) throw new SqlErr(1801, $"Database '{name}' already exists. Choose a different database name.", 16);
        var d = new DbInfo { Name = name, Owner = Login, Collation = cd.Collation?.Value ?? Server.DefaultCollation };
        foreach (var fg in cd.FileGroups)
        {
            string group = fg.Name?.Value ?? "PRIMARY";
            if (fg.Name != null) d.FileGroups.Add(group + (fg.ContainsFileStream ? "|FILESTREAM" : ""));
            foreach (var fd in fg.FileDeclarations)
            {
                var (ln, path) = FileDecl(fd, f);
                string type = fg.ContainsFileStream ? "FILESTREAM" : d.Files.Any(x => x.Type == "ROWS") ? "ROWS2" : "ROWS";
                d.Files.Add(new DbFile { Name = ln ?? name, Path = path, Type = type, FileGroup = group });
            }
        }
        foreach (var fd in cd.LogOn)
        {
            var (ln, path) = FileDecl(fd, f);
            d.Files.Add(new DbFile { Name = ln ?? name + "_log", Path = path, Type = "LOG" });
        }
        bool attach = cd.AttachMode is AttachMode.Attach or AttachMode.AttachRebuildLog or AttachMode.AttachForceRebuildLog;
        if (!d.Files.Any(x => x.Type == "ROWS"))
        {
            if (attach) throw new SqlErr(1829, "The FOR ATTACH option requires that at least the primary file be specified.", 16);
            d.Files.Insert(0, new DbFile { Name = name, Path = Path.Combine(Server.DataDir, name + ".mdf"), Type = "ROWS", FileGroup = "PRIMARY" });
        }
        if (!attach && !d.Files.Any(x => x.Type == "LOG"))
            d.Files.Add(new DbFile { Name = name + "_log", Path = Path.ChangeExtension(d.DataFile, null) + "_log.ldf", Type = "LOG" });
        foreach (var fl in d.Files) if (fl.Path == null) throw new SqlErr(5105, "A file activation error occurred.", 16);
        string mdf = d.DataFile;
        if (attach)
        {
            if (!File.Exists(mdf)) throw new SqlErr(5120, $"Unable to open the physical file \"{mdf}\". Operating system error 2: \"2(The system cannot find the file specified.)\".", 16);
            if (Server.State.Databases.Any(x => x.Files.Any(fl => fl.Path.Equals(mdf, StringComparison.Ordinal)))) throw new SqlErr(5120, $"Unable to open the physical file \"{mdf}\". Operating system error 32: \"32(The process cannot access the file because it is being used by another process.)\".", 16);
            var info = ReadDbInfo(mdf);
            if (info == null) throw new SqlErr(5172, $"The header for file '{mdf}' is not a valid database file header. The FILE SIZE property is incorrect.", 16);
            // files named by the attach win (typed by what they are); names and the rest come from the file's own record
            var rows = d.Files.First(x => x.Type == "ROWS"); rows.Name = info.Files.FirstOrDefault(x => x.Type == "ROWS")?.Name ?? rows.Name;
            foreach (var fl in d.Files.Where(x => x != rows))
            {
                if (fl.Type == "ROWS2" || fl.Type == "ROWS")
                    fl.Type = fl.Path.EndsWith(".ldf", StringComparison.OrdinalIgnoreCase) ? "LOG" : Directory.Exists(fl.Path) || Path.GetExtension(fl.Path) == "" ? "FILESTREAM" : "ROWS2";
                var known = info.Files.FirstOrDefault(x => x.Type == fl.Type && Path.GetFileName(Server.NormPath(x.Path)) == Path.GetFileName(fl.Path)) ?? info.Files.FirstOrDefault(x => x.Type == fl.Type);
                if (known != null) { fl.Name = known.Name; fl.FileGroup = known.FileGroup; }
                fl.Name ??= name + (fl.Type == "LOG" ? "_log" : "_" + fl.Type.ToLowerInvariant());
            }
            foreach (var fl in info.Files.Where(x => x.Type != "ROWS"))
            {
                if (d.Files.Any(x => x.Type == fl.Type)) continue;
                string p = fl.Type == "LOG" ? Path.Combine(Path.GetDirectoryName(mdf)!, Path.GetFileName(Server.NormPath(fl.Path))) : fl.Path;
                d.Files.Add(new DbFile { Name = fl.Name, Path = p, Type = fl.Type, FileGroup = fl.FileGroup });
            }
            foreach (var g in info.FileGroups) if (!d.FileGroups.Contains(g, StringComparer.OrdinalIgnoreCase)) d.FileGroups.Add(g);
            d.Collation = info.Collation ?? d.Collation;
            d.FullTextCatalogs = info.FullTextCatalogs; d.FullTextTracking = new(info.FullTextTracking, StringComparer.OrdinalIgnoreCase);
            d.Users = new(info.Users, StringComparer.OrdinalIgnoreCase); d.RoleMembers = new(info.RoleMembers, StringComparer.OrdinalIgnoreCase);
            if (!d.Files.Any(x => x.Type == "LOG")) d.Files.Add(new DbFile { Name = name + "_log", Path = Path.ChangeExtension(mdf, null) + "_log.ldf", Type = "LOG" });
            foreach (var fl in d.Files)
            {
                if (fl.Type == "LOG" && !File.Exists(fl.Path))
                {
                    if (cd.AttachMode == AttachMode.Attach && !(info.Files.Count(x => x.Type == "LOG") > 0 && cd.LogOn.Count == 0))
                        throw new SqlErr(5120, $"Unable to open the physical file \"{fl.Path}\". Operating system error 2: \"2(The system cannot find the file specified.)\".", 16);
                    File.WriteAllText(fl.Path, "log\n");
                    Out.Message(false, 5025, $"New log file '{fl.Path}' was created.", 10);
                }
                if (fl.Type == "FILESTREAM") Directory.CreateDirectory(fl.Path);
            }
        }
        else
        {
            foreach (var fl in d.Files)
            {
                if (fl.Type == "FILESTREAM")
                {
                    if (Directory.Exists(fl.Path) && Directory.EnumerateFileSystemEntries(fl.Path).Any()) throw new SqlErr(5170, $"Cannot create file '{fl.Path}' because it already exists. Change the file path or the file name, and retry the operation.", 16);
                    continue;
                }
                if (File.Exists(fl.Path)) throw new SqlErr(5170, $"Cannot create file '{fl.Path}' because it already exists. Change the file path or the file name, and retry the operation.", 16);
                var dir = Path.GetDirectoryName(fl.Path);
                if (!string.IsNullOrEmpty(dir) && !Directory.Exists(dir)) throw new SqlErr(5133, $"Directory lookup for the file \"{fl.Path}\" failed with the operating system error 2(The system cannot find the file specified.).", 16);
            }
            foreach (var fl in d.Files)
            {
                if (fl.Type == "FILESTREAM") Directory.CreateDirectory(fl.Path);
                else if (fl.Type == "LOG") File.WriteAllText(fl.Path, "log\n");
                else if (fl.Type == "ROWS2") File.WriteAllText(fl.Path, "data\n");
            }
        }
        lock (Server.State)
        {
            d.Id = Server.State.NextDbId++;
            Server.State.Databases.Add(d);
        }
        WriteDbInfo(d);
        Server.Save();
    }

    /// <summary>Each database file keeps its own description, read when it is attached or restored.</summary>
    void WriteDbInfo(DbInfo d)
    {
        using var c = Server.OpenSqlite(d.DataFile);
        using var cmd = c.CreateCommand();
        cmd.CommandText = "CREATE TABLE IF NOT EXISTS __dbinfo (k TEXT PRIMARY KEY, v TEXT); INSERT OR REPLACE INTO __dbinfo VALUES ('info', $v);" +
                          "CREATE TABLE IF NOT EXISTS __modules (name TEXT PRIMARY KEY COLLATE NOCASE, type TEXT, definition TEXT, created TEXT, id INTEGER);" +
                          "CREATE TABLE IF NOT EXISTS __identity (tbl TEXT PRIMARY KEY COLLATE NOCASE, col TEXT, seed INTEGER, incr INTEGER, cur INTEGER)";
        cmd.Parameters.AddWithValue("$v", JsonSerializer.Serialize(d));
        cmd.ExecuteNonQuery();
    }

    static DbInfo ReadDbInfo(string mdf)
    {
        try
        {
            var head = new byte[16];
            using (var fs = File.OpenRead(mdf)) if (fs.Read(head, 0, 16) < 16 || Encoding.ASCII.GetString(head, 0, 15) != "SQLite format 3") return null;
            using var c = Server.OpenSqlite(mdf);
            using var cmd = c.CreateCommand();
            cmd.CommandText = "SELECT v FROM __dbinfo WHERE k = 'info'";
            var v = cmd.ExecuteScalar() as string;
            return v == null ? new DbInfo() : JsonSerializer.Deserialize<DbInfo>(v);
        }
        catch (Exception) { return null; }
    }

    List<Session> Users(string db) => Server.Sessions().Where(s => s != this && !s.Killed && s.Db.Equals(db, StringComparison.OrdinalIgnoreCase)).ToList();

    void CloseEverywhere(string db) { foreach (var s in Server.Sessions()) s.CloseDb(db); SqliteConnection.ClearAllPools(); }

    void DropDatabase(string name, bool ifExists)
    {
        var d = Server.FindDb(name);
        if (d == null) { if (ifExists) return; throw new SqlErr(3701, $"Cannot drop the database '{name}', because it does not exist or you do not have permission.", 11); }
        if (d.System) throw new SqlErr(3708, $"Cannot drop the database '{name}' because it is a system database.", 16);
        if (Db.Equals(d.Name, StringComparison.OrdinalIgnoreCase) || Users(d.Name).Count > 0) throw new SqlErr(3702, $"Cannot drop database \"{d.Name}\" because it is currently in use.", 16);
        CloseEverywhere(d.Name);
        if (d.State == "ONLINE" || d.State == "RESTORING")
            foreach (var fl in d.Files)
            {
                try { if (fl.Type == "FILESTREAM") { if (Directory.Exists(fl.Path)) Directory.Delete(fl.Path, true); } else if (File.Exists(fl.Path)) File.Delete(fl.Path); }
                catch (IOException) { }
                foreach (var x in new[] { "-journal", "-wal", "-shm" }) if (File.Exists(fl.Path + x)) File.Delete(fl.Path + x);
            }
        lock (Server.State) Server.State.Databases.Remove(d);
        Server.Save();
    }

    void AlterDatabaseSet(AlterDatabaseSetStatement ads)
    {
        var d = DbOf(ads.DatabaseName, ads.UseCurrent);
        bool immediate = ads.Termination?.ImmediateRollback == true || ads.Termination?.RollbackAfter != null;
        foreach (var o in ads.Options)
        {
            switch (o.OptionKind)
            {
                case DatabaseOptionKind.Offline:
                    if (Users(d.Name).Count > 0 && !immediate) throw new SqlErr(5070, $"Database state cannot be changed while other users are using the database '{d.Name}'", 16);
                    KillUsers(d.Name);
                    if (Db.Equals(d.Name, StringComparison.OrdinalIgnoreCase)) Use("master");
                    CloseEverywhere(d.Name);
                    d.State = "OFFLINE"; break;
                case DatabaseOptionKind.Online:
                    if (d.State == "OFFLINE")
                    {
                        if (!File.Exists(d.DataFile)) throw new SqlErr(5120, $"Unable to open the physical file \"{d.DataFile}\". Operating system error 2: \"2(The system cannot find the file specified.)\".", 16);
                        d.State = "ONLINE";
                    }
                    break;
                case DatabaseOptionKind.SingleUser:
                    if (Users(d.Name).Count > 0 && !immediate) throw new SqlErr(5064, $"Changes to the state or options of database '{d.Name}' cannot be made at this time. The database is in single-user mode, and a user is currently connected to it.", 16);
                    KillUsers(d.Name);
                    d.UserAccess = "SINGLE_USER"; break;
                case DatabaseOptionKind.MultiUser: d.UserAccess = "MULTI_USER"; break;
                case DatabaseOptionKind.RestrictedUser: d.UserAccess = "RESTRICTED_USER"; break;
                default:
                    if (o is LiteralDatabaseOption lo && o.OptionKind.ToString().Contains("Compat")) d.Compat = int.Parse(lo.Value.Value);
                    else if (o is RecoveryDatabaseOption ro) d.Recovery = ro.Value.ToString().ToUpperInvariant() switch { "SIMPLE" => "SIMPLE", "BULKLOGGED" => "BULK_LOGGED", _ => "FULL" };
                    break;
            }
        }
        Server.Save();
    }

    void KillUsers(string db)
    {
        foreach (var s in Users(db)) { s.Killed = true; s.Conn.Kill(); s.CloseDb(db); }
    }

    public void RollbackSilently() { try { if (TranCount > 0) RollbackTran(); } catch { } }

    void Kill(int spid)
    {
        if (spid == Spid) throw new SqlErr(6104, "Cannot use KILL to kill your own process.", 16);
        var s = Server.SessionById(spid) ?? throw new SqlErr(6106, $"Process ID {spid} is not an active process ID.", 16);
        if (Server.IsSrvRoleMember(Login, "sysadmin") != 1L && Server.IsSrvRoleMember(Login, "processadmin") != 1L)
            throw new SqlErr(6102, "User does not have permission to use the KILL statement.", 14);
        s.Killed = true; s.Conn.Kill();
    }

    int DetachDb(string name)
    {
        var d = Server.FindDb(name) ?? throw new SqlErr(15010, $"The database '{name}' does not exist. Supply a valid database name. To see available databases, use sys.databases.", 16);
        if (d.System) throw new SqlErr(7940, $"System databases master, model, msdb, and tempdb cannot be detached.", 16);
        if (Users(d.Name).Count > 0 || Db.Equals(d.Name, StringComparison.OrdinalIgnoreCase)) throw new SqlErr(3703, $"Cannot detach the database '{d.Name}' because it is currently in use.", 16);
        if (d.State == "ONLINE") WriteDbInfo(d);
        CloseEverywhere(d.Name);
        lock (Server.State) Server.State.Databases.Remove(d);
        Server.Save();
        return 0;
    }

    // ---------------- backup and restore ----------------
    const string BakMagic = "SQLSTANDIN-BACKUP-1";

    sealed class BakSet { public string Database { get; set; } public int Type { get; set; } public string Start { get; set; } public string Finish { get; set; } public string Name { get; set; } public long Size { get; set; } public DbInfo Info { get; set; } public string User { get; set; } public long Lsn { get; set; } public long BaseLsn { get; set; } }

    static List<(BakSet set, long offset)> ReadSets(string path)
    {
        if (!File.Exists(path)) throw new SqlErr(3201, $"Cannot open backup device '{path}'. Operating system error 2(The system cannot find the file specified.).", 16);
        var res = new List<(BakSet, long)>();
        using var fs = File.OpenRead(path);
        using var br = new BinaryReader(fs);
        try
        {
            if (br.ReadString() != BakMagic) throw new SqlErr(3241, $"The media family on device '{path}' is incorrectly formed. SQL Server cannot process this media family.", 16);
            while (fs.Position < fs.Length)
            {
                var set = JsonSerializer.Deserialize<BakSet>(br.ReadString());
                long len = br.ReadInt64();
                res.Add((set, fs.Position));
                fs.Seek(len, SeekOrigin.Current);
            }
        }
        catch (EndOfStreamException) { throw new SqlErr(3241, $"The media family on device '{path}' is incorrectly formed. SQL Server cannot process this media family.", 16); }
        return res;
    }

    /// <summary>A failed BACKUP/RESTORE sends its own error, then 3013 "... is terminating abnormally." (as SQL Server does).</summary>
    void Abnormally(string what, Frame f, Action work)
    {
        try { work(); }
        catch (SqlErr e) when (e.Number != 3013 && !e.AbortBatch)
        {
            if (f.TryDepth == 0) { LastError = e.Number; Out.Message(true, e.Number, e.Message, e.Class, e.State, f.ProcName ?? ""); }
            throw new SqlErr(3013, what + " is terminating abnormally.", 16);
        }
    }

    void Backup(BackupDatabaseStatement bk, Frame f)
    {
        string dbName = IdOrValue(bk.DatabaseName, f);
        var d = Server.FindDb(dbName) ?? throw new SqlErr(911, $"Database '{dbName}' does not exist. Make sure that the name is entered correctly.", 16);
        if (d.State != "ONLINE") throw new SqlErr(942, $"Database '{d.Name}' cannot be opened because it is offline.", 14);
        if (bk.Devices.Count == 0) throw new SqlErr(3206, "Backup device does not exist.", 16);
        string path = Server.NormPath(ValueOf(bk.Devices[0].PhysicalDevice, f));
        bool diff = bk.Options.Any(o => o.OptionKind == BackupOptionKind.Differential);
        bool init = bk.Options.Any(o => o.OptionKind is BackupOptionKind.Init or BackupOptionKind.Format);
        string setName = bk.Options.Where(o => o.OptionKind == BackupOptionKind.Name).Select(o => ValueOf(o.Value, f)).FirstOrDefault();
        if (diff && d.LastFullBackup == null)
            throw new SqlErr(3035, $"Cannot perform a differential backup for database \"{d.Name}\", because a current database backup does not exist. Perform a full database backup by reissuing BACKUP DATABASE, omitting the WITH DIFFERENTIAL option.", 16);
        var dir = Path.GetDirectoryName(path);
        if (!string.IsNullOrEmpty(dir) && !Directory.Exists(dir)) throw new SqlErr(3201, $"Cannot open backup device '{path}'. Operating system error 3(The system cannot find the path specified.).", 16);
        var start = DateTime.Now;
        string tmp = Path.Combine(Server.DataDir, "backup-" + Guid.NewGuid().ToString("N") + ".tmp");
        try
        {
            using (var src = Server.OpenSqlite(d.DataFile))
            using (var dst = Server.OpenSqlite(tmp)) src.BackupDatabase(dst);
            SqliteConnection.ClearAllPools();
            var data = File.ReadAllBytes(tmp);
            long lsn = DateTime.UtcNow.Ticks;
            var set = new BakSet { Database = d.Name, Type = diff ? 5 : 1, Start = Conv.DateStr(start), Finish = Conv.DateStr(DateTime.Now), Name = setName, Size = data.Length, Info = d, User = Login, Lsn = lsn, BaseLsn = diff ? long.Parse(d.LastFullBackup) : lsn };
            bool append = !init && File.Exists(path);
            if (append) ReadSets(path);
            using (var fs = new FileStream(path, append ? FileMode.Append : FileMode.Create))
            using (var bw = new BinaryWriter(fs))
            {
                if (!append) bw.Write(BakMagic);
                bw.Write(JsonSerializer.Serialize(set));
                bw.Write((long)data.Length);
                bw.Write(data);
            }
            if (!diff) { d.LastFullBackup = lsn.ToString(); Server.Save(); }
            long pages = Math.Max(1, data.Length / 8192);
            int fileNo = ReadSets(path).Count;
            Out.Message(false, 4035, $"Processed {pages} pages for database '{d.Name}', file '{d.Files[0].Name}' on file {fileNo}.", 0);
            Out.Message(false, 3014, $"BACKUP DATABASE {(diff ? "WITH DIFFERENTIAL " : "")}successfully processed {pages} pages in {(DateTime.Now - start).TotalSeconds:0.000} seconds.", 0);
        }
        finally { if (File.Exists(tmp)) File.Delete(tmp); }
    }

    void Restore(RestoreStatement rs, Frame f)
    {
        string path = rs.Devices.Count > 0 ? Server.NormPath(ValueOf(rs.Devices[0].PhysicalDevice, f)) : null;
        int fileNo = 1;
        foreach (var o in rs.Options)
            if (o.OptionKind == RestoreOptionKind.File && o is ScalarExpressionRestoreOption so) fileNo = (int)(Conv.ToLong(Eval(so.Value, f)) ?? 1);
        switch (rs.Kind)
        {
            case RestoreStatementKind.VerifyOnly:
                {
                    var sets = ReadSets(path);
                    if (fileNo < 1 || fileNo > sets.Count) throw new SqlErr(4038, $"Cannot find file ID {fileNo} on device '{path}'.", 16);
                    using (var fs = File.OpenRead(path)) if (fs.Length < sets[fileNo - 1].offset + sets[fileNo - 1].set.Size) throw new SqlErr(3203, $"Read on \"{path}\" failed: 38(Reached the end of the file.)", 16);
                    Out.Message(false, 3262, $"The backup set on file {fileNo} is valid.", 0);
                    return;
                }
            case RestoreStatementKind.FileListOnly:
                {
                    var sets = ReadSets(path);
                    if (fileNo < 1 || fileNo > sets.Count) throw new SqlErr(4038, $"Cannot find file ID {fileNo} on device '{path}'.", 16);
                    var set = sets[fileNo - 1].set;
                    var r = new ResultSet();
                    foreach (var (n, t) in new[] { ("LogicalName", TypeInfo.NVarChar), ("PhysicalName", TypeInfo.NVarChar), ("Type", new TypeInfo(SqlT.Char, 1)), ("FileGroupName", TypeInfo.NVarChar), ("Size", new TypeInfo(SqlT.Decimal, 0, 20, 0)), ("MaxSize", new TypeInfo(SqlT.Decimal, 0, 20, 0)), ("FileId", TypeInfo.BigInt), ("BackupSizeInBytes", TypeInfo.BigInt), ("IsReadOnly", TypeInfo.Bit), ("IsPresent", TypeInfo.Bit) })
                    { r.Names.Add(n); r.Types.Add(t); }
                    long id = 1;
                    foreach (var fl in set.Info.Files)
                        r.Rows.Add(new object[] { fl.Name, fl.Path, fl.Type switch { "LOG" => "L", "FILESTREAM" => "S", _ => "D" }, fl.Type == "LOG" ? null : fl.FileGroup ?? "PRIMARY", (double)(fl.Type == "ROWS" ? set.Size : 0), 35184372080640.0, id++, fl.Type == "ROWS" ? set.Size : 0L, 0L, 1L });
                    Out.ResultSet(r); Done(f, 0xC1, r.Rows.Count);
                    return;
                }
            case RestoreStatementKind.HeaderOnly:
                {
                    var sets = ReadSets(path);
                    var r = new ResultSet();
                    foreach (var (n, t) in new[] { ("BackupName", TypeInfo.NVarChar), ("BackupDescription", TypeInfo.NVarChar), ("BackupType", new TypeInfo(SqlT.SmallInt)), ("ExpirationDate", TypeInfo.DateTime), ("Compressed", TypeInfo.Bit), ("Position", new TypeInfo(SqlT.SmallInt)), ("DeviceType", new TypeInfo(SqlT.TinyInt)), ("UserName", TypeInfo.NVarChar), ("ServerName", TypeInfo.NVarChar), ("DatabaseName", TypeInfo.NVarChar), ("DatabaseVersion", TypeInfo.Int), ("DatabaseCreationDate", TypeInfo.DateTime), ("BackupSize", new TypeInfo(SqlT.Decimal, 0, 20, 0)), ("FirstLSN", new TypeInfo(SqlT.Decimal, 0, 25, 0)), ("LastLSN", new TypeInfo(SqlT.Decimal, 0, 25, 0)), ("CheckpointLSN", new TypeInfo(SqlT.Decimal, 0, 25, 0)), ("DatabaseBackupLSN", new TypeInfo(SqlT.Decimal, 0, 25, 0)), ("BackupStartDate", TypeInfo.DateTime), ("BackupFinishDate", TypeInfo.DateTime), ("SortOrder", new TypeInfo(SqlT.SmallInt)), ("CodePage", new TypeInfo(SqlT.SmallInt)), ("CompatibilityLevel", new TypeInfo(SqlT.TinyInt)), ("SoftwareVersionMajor", TypeInfo.Int), ("MachineName", TypeInfo.NVarChar), ("RecoveryModel", TypeInfo.NVarChar), ("Collation", TypeInfo.NVarChar), ("DifferentialBaseLSN", new TypeInfo(SqlT.Decimal, 0, 25, 0)) })
                    { r.Names.Add(n); r.Types.Add(t); }
                    int pos = 1;
                    foreach (var (s, _) in sets)
                        r.Rows.Add(new object[] { s.Name, null, (long)s.Type, null, 0L, (long)pos++, 2L, s.User, Server.ServerName, s.Database, 904L, s.Info.Created, (double)s.Size, (double)s.Lsn, (double)s.Lsn, (double)s.Lsn, (double)s.BaseLsn, s.Start, s.Finish, 52L, 0L, (long)s.Info.Compat, 15L, Server.Machine, s.Info.Recovery, s.Info.Collation, (double)s.BaseLsn });
                    Out.ResultSet(r); Done(f, 0xC1, r.Rows.Count);
                    return;
                }
            case RestoreStatementKind.Database:
                RestoreDatabase(rs, f, path, fileNo);
                return;
            default:
                Out.Message(false, 3014, "RESTORE successfully processed 0 pages.", 0);
                return;
        }
    }

    void RestoreDatabase(RestoreStatement rs, Frame f, string path, int fileNo)
    {
        string dbName = IdOrValue(rs.DatabaseName, f);
        bool replace = rs.Options.Any(o => o.OptionKind == RestoreOptionKind.Replace);
        bool norecovery = rs.Options.Any(o => o.OptionKind == RestoreOptionKind.NoRecovery);
        var existing = Server.FindDb(dbName);
        if (path == null)
        {
            // RESTORE DATABASE x WITH RECOVERY
            if (existing == null) throw new SqlErr(3701, $"Cannot find database '{dbName}'.", 16);
            if (existing.State != "RESTORING") throw new SqlErr(3101, "The database is already fully recovered.", 16);
            existing.State = "ONLINE"; Server.Save();
            Out.Message(false, 3014, "RESTORE DATABASE successfully processed 0 pages.", 0);
            return;
        }
        var sets = ReadSets(path);
        if (fileNo < 1 || fileNo > sets.Count) throw new SqlErr(4038, $"Cannot find file ID {fileNo} on device '{path}'.", 16);
        var (set, offset) = sets[fileNo - 1];
        if (existing != null && existing.System) throw new SqlErr(3108, "To restore the master database, the server must be running in single-user mode.", 16);
        if (set.Type == 5)
        {
            if (existing == null || existing.State != "RESTORING")
                throw new SqlErr(3117, "The log or differential backup cannot be restored because no files are ready to rollforward.", 16);
        }
        else if (existing != null && existing.State != "RESTORING")
        {
            if (!replace && !set.Database.Equals(existing.Name, StringComparison.OrdinalIgnoreCase))
                throw new SqlErr(3154, $"The backup set holds a backup of a database other than the existing '{existing.Name}' database.", 16);
            if (Users(existing.Name).Count > 0 || Db.Equals(existing.Name, StringComparison.OrdinalIgnoreCase))
                throw new SqlErr(3101, "Exclusive access could not be obtained because the database is in use.", 16);
        }
        var moves = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
        foreach (var o in rs.Options.OfType<MoveRestoreOption>()) moves[ValueOf(o.LogicalFileName, f)] = Server.NormPath(ValueOf(o.OSFileName, f));
        var files = new List<DbFile>();
        foreach (var fl in set.Info.Files)
        {
            string p = moves.TryGetValue(fl.Name, out var mp) ? mp
                : existing?.Files.FirstOrDefault(x => x.Name.Equals(fl.Name, StringComparison.OrdinalIgnoreCase))?.Path ?? fl.Path;
            files.Add(new DbFile { Name = fl.Name, Path = p, Type = fl.Type, FileGroup = fl.FileGroup });
        }
        var mdf = files.First(x => x.Type == "ROWS").Path;
        if (existing == null && !replace && File.Exists(mdf) && Server.State.Databases.All(x => x.DataFile != mdf))
            throw new SqlErr(3142, $"File \"{files[0].Name}\" cannot be restored over the existing \"{mdf}\". Reissue the RESTORE statement using WITH REPLACE to overwrite pre-existing files, or WITH MOVE to identify an alternate location.", 16);
        foreach (var fl in files)
            if (Server.State.Databases.Any(x => x != existing && x.Files.Any(o => o.Path == fl.Path)))
                throw new SqlErr(3156, $"File '{fl.Name}' cannot be restored to '{fl.Path}'. Use WITH MOVE to identify a valid location for the file.", 16);
        if (existing != null) CloseEverywhere(existing.Name);
        var dir = Path.GetDirectoryName(mdf);
        if (!string.IsNullOrEmpty(dir)) Directory.CreateDirectory(dir);
        using (var fs = File.OpenRead(path))
        {
            fs.Seek(offset, SeekOrigin.Begin);
            var buf = new byte[set.Size]; int read = 0;
            while (read < buf.Length) { int n = fs.Read(buf, read, buf.Length - read); if (n <= 0) throw new SqlErr(3203, $"Read on \"{path}\" failed: 38(Reached the end of the file.)", 16); read += n; }
            foreach (var x in new[] { "-journal", "-wal", "-shm" }) if (File.Exists(mdf + x)) File.Delete(mdf + x);
            File.WriteAllBytes(mdf, buf);
        }
        foreach (var fl in files)
        {
            if (fl.Type == "LOG") File.WriteAllText(fl.Path, "log\n");
            else if (fl.Type == "FILESTREAM") Directory.CreateDirectory(fl.Path);
            else if (fl.Type == "ROWS2" && !File.Exists(fl.Path)) File.WriteAllText(fl.Path, "data\n");
        }
        var d = existing ?? new DbInfo { Name = dbName };
        d.Files = files;
        d.Collation = set.Info.Collation; d.Compat = set.Info.Compat; d.Recovery = set.Info.Recovery;
        d.FileGroups = set.Info.FileGroups; d.FullTextCatalogs = set.Info.FullTextCatalogs;
        d.FullTextTracking = new(set.Info.FullTextTracking, StringComparer.OrdinalIgnoreCase);
        d.Users = new(set.Info.Users, StringComparer.OrdinalIgnoreCase); d.RoleMembers = new(set.Info.RoleMembers, StringComparer.OrdinalIgnoreCase);
        d.State = norecovery ? "RESTORING" : "ONLINE";
        d.UserAccess = "MULTI_USER";
        if (existing == null) lock (Server.State) { d.Id = Server.State.NextDbId++; Server.State.Databases.Add(d); }
        Server.Save();
        if (d.State == "ONLINE") WriteDbInfo(d);
        long pages = Math.Max(1, set.Size / 8192);
        Out.Message(false, 4035, $"Processed {pages} pages for database '{d.Name}', file '{files[0].Name}' on file {fileNo}.", 0);
        Out.Message(false, 3014, $"RESTORE DATABASE successfully processed {pages} pages.", 0);
    }

    // ---------------- system procedures ----------------
    object ArgV(List<Arg> args, int pos, params string[] names)
    {
        foreach (var a in args) if (a.Name != null && names.Any(n => n.Equals(a.Name.TrimStart('@'), StringComparison.OrdinalIgnoreCase))) return a.Value;
        return pos < args.Count && args[pos].Name == null ? args[pos].Value : null;
    }
    string ArgS(List<Arg> args, int pos, params string[] names) => Conv.Str(ArgV(args, pos, names));

    int? SystemProc(string name, List<Arg> args, Frame f)
    {
        switch (name.ToLowerInvariant())
        {
            case "sp_configure":
                {
                    string opt = ArgS(args, 0, "configname");
                    var val = ArgV(args, 1, "configvalue");
                    if (opt == null)
                    {
                        var r = new ResultSet();
                        foreach (var (n, t) in new[] { ("name", TypeInfo.NVarChar), ("minimum", TypeInfo.Int), ("maximum", TypeInfo.Int), ("config_value", TypeInfo.Int), ("run_value", TypeInfo.Int) }) { r.Names.Add(n); r.Types.Add(t); }
                        foreach (var kv in Server.State.Config)
                        {
                            long run = Server.State.ConfigInUse.GetValueOrDefault(kv.Key, kv.Value);
                            bool fsl = kv.Key == "filestream_access_level";
                            if (fsl && Server.FilestreamSettings() is { } fs0) run = Math.Min(run, fs0.Level);
                            r.Rows.Add(new object[] { fsl ? "filestream access level" : kv.Key, 0L, fsl ? 2L : 2147483647L, kv.Value, run });
                        }
                        Out.ResultSet(r); Done(f, 0xC1, r.Rows.Count); return 0;
                    }
                    string key = opt.Trim();
                    if (!Server.State.Config.ContainsKey(key))
                    {
                        var known = new[] { "filestream access level", "max server memory (MB)", "min server memory (MB)", "remote admin connections", "Ad Hoc Distributed Queries", "default full-text language", "contained database authentication", "user instances enabled" };
                        var k2 = known.FirstOrDefault(k => k.Replace(" ", "_").Equals(key.Replace(" ", "_"), StringComparison.OrdinalIgnoreCase));
                        if (k2 == null) throw new SqlErr(15123, $"The configuration option '{opt}' does not exist, or it may be an advanced option.", 16);
                        key = k2.Replace(' ', '_') == "filestream_access_level" ? "filestream_access_level" : k2;
                    }
                    if (val == null)
                    {
                        // one option: its row (the run value of FILESTREAM access is bounded by the instance's level)
                        var r = new ResultSet();
                        foreach (var (n, t) in new[] { ("name", TypeInfo.NVarChar), ("minimum", TypeInfo.Int), ("maximum", TypeInfo.Int), ("config_value", TypeInfo.Int), ("run_value", TypeInfo.Int) }) { r.Names.Add(n); r.Types.Add(t); }
                        long cfg = Server.State.Config.GetValueOrDefault(key), run = Server.State.ConfigInUse.GetValueOrDefault(key, cfg);
                        bool fsl = key == "filestream_access_level";
                        if (fsl && Server.FilestreamSettings() is { } fs) run = Math.Min(run, fs.Level);
                        r.Rows.Add(new object[] { fsl ? "filestream access level" : key, 0L, fsl ? 2L : 2147483647L, cfg, run });
                        Out.ResultSet(r); Done(f, 0xC1, 1); return 0;
                    }
                    long old = Server.State.Config.GetValueOrDefault(key);
                    if (val != null)
                    {
                        Server.State.Config[key] = Conv.ToLong(val) ?? 0;
                        Out.Message(false, 15457, $"Configuration option '{key}' changed from {old} to {Server.State.Config[key]}. Run the RECONFIGURE statement to install.", 0);
                        Server.Save();
                    }
                    return 0;
                }
            case "sp_detach_db": return DetachDb(ArgS(args, 0, "dbname"));
            case "sp_attach_db":
            case "sp_attach_single_file_db":
                {
                    string db = ArgS(args, 0, "dbname");
                    var filesArgs = args.Skip(1).Select(a => Server.NormPath(Conv.Str(a.Value))).Where(x => x != null).ToList();
                    var sb = new StringBuilder($"CREATE DATABASE [{db}] ON ");
                    sb.Append(string.Join(", ", filesArgs.Select(x => $"(FILENAME = N'{x.Replace("'", "''")}')")));
                    sb.Append(name.Contains("single") ? " FOR ATTACH_REBUILD_LOG" : " FOR ATTACH");
                    ExecInner(sb.ToString(), new Frame { InProc = true });
                    return 0;
                }
            case "sp_addrolemember": AddDbRole(ArgS(args, 0, "rolename"), ArgS(args, 1, "membername")); Server.Save(); return 0;
            case "sp_droprolemember": { var d = Server.FindDb(Db); if (d.RoleMembers.TryGetValue(ArgS(args, 0, "rolename"), out var l)) l.RemoveAll(x => x.Equals(ArgS(args, 1, "membername"), StringComparison.OrdinalIgnoreCase)); Server.Save(); return 0; }
            case "sp_addsrvrolemember": AddSrvRole(ArgS(args, 0, "loginame"), ArgS(args, 1, "rolename")); Server.Save(); return 0;
            case "sp_dropsrvrolemember": Server.FindLogin(ArgS(args, 0, "loginame"))?.Roles.RemoveAll(r => r.Equals(ArgS(args, 1, "rolename"), StringComparison.OrdinalIgnoreCase)); Server.Save(); return 0;
            case "sp_addlogin":
                {
                    string l = ArgS(args, 0, "loginame");
                    if (Server.FindLogin(l) != null) throw new SqlErr(15025, $"The server principal '{l}' already exists.", 16);
                    lock (Server.State) Server.State.Logins.Add(new LoginInfo { Name = l, Password = ArgS(args, 1, "passwd") ?? "", DefaultDb = ArgS(args, 2, "defdb") ?? "master" });
                    Server.Save(); return 0;
                }
            case "sp_droplogin": { var l = Server.FindLogin(ArgS(args, 0, "loginame")); if (l != null) lock (Server.State) Server.State.Logins.Remove(l); Server.Save(); return 0; }
            case "sp_password":
                {
                    var l = Server.FindLogin(ArgS(args, 2, "loginame") ?? Login) ?? throw new SqlErr(15007, "'' is not a valid login or you do not have permission.", 16);
                    l.Password = ArgS(args, 1, "new") ?? ""; Server.Save(); return 0;
                }
            case "sp_defaultdb": { var l = Server.FindLogin(ArgS(args, 0, "loginame")); if (l != null) l.DefaultDb = ArgS(args, 1, "defdb"); Server.Save(); return 0; }
            case "sp_grantdbaccess":
            case "sp_adduser":
                {
                    var d = Server.FindDb(Db); string login = ArgS(args, 0, "loginame"); string user = ArgS(args, 1, "name_in_db", "name_in_db") ?? login;
                    if (Server.FindLogin(login) == null) throw new SqlErr(15007, $"'{login}' is not a valid login or you do not have permission.", 16);
                    if (d.Users.ContainsKey(user)) throw new SqlErr(15023, $"User, group, or role '{user}' already exists in the current database.", 16);
                    d.Users[user] = login; Server.Save(); return 0;
                }
            case "sp_revokedbaccess":
            case "sp_dropuser": { Server.FindDb(Db).Users.Remove(ArgS(args, 0, "name_in_db", "name_in_db") ?? ""); Server.Save(); return 0; }
            case "sp_change_users_login":
                {
                    var d = Server.FindDb(Db); string action = ArgS(args, 0, "Action") ?? ""; string user = ArgS(args, 1, "UserNamePattern"); string login = ArgS(args, 2, "LoginName") ?? user;
                    if (action.Equals("Auto_Fix", StringComparison.OrdinalIgnoreCase) || action.Equals("Update_One", StringComparison.OrdinalIgnoreCase)) { if (user != null) d.Users[user] = login; }
                    Server.Save(); return 0;
                }
            case "sp_changedbowner": { var d = Server.FindDb(Db); d.Owner = ArgS(args, 0, "loginame") ?? d.Owner; Server.Save(); return 0; }
            case "sp_rename":
                {
                    string obj = ArgS(args, 0, "objname"), newName = ArgS(args, 1, "newname"), type = ArgS(args, 2, "objtype");
                    var parts = SplitName(obj);
                    if (type != null && type.Equals("COLUMN", StringComparison.OrdinalIgnoreCase) || parts.Count >= 2 && TableExists(parts[^2]) && type == null)
                    {
                        string tbl = parts[^2], col = parts[^1];
                        if (!TableCols(Tr.Q(tbl)).Any(c => c.Name.Equals(col, StringComparison.OrdinalIgnoreCase))) throw new SqlErr(15248, "Either the parameter @objname is ambiguous or the claimed @objtype (COLUMN) is wrong.", 11);
                        if (col != newName)
                        {
                            if (col.Equals(newName, StringComparison.OrdinalIgnoreCase)) { Run($"ALTER TABLE {Tr.Q(tbl)} RENAME COLUMN {Tr.Q(col)} TO {Tr.Q(newName + "__tmp")}", null); col = newName + "__tmp"; }
                            Run($"ALTER TABLE {Tr.Q(tbl)} RENAME COLUMN {Tr.Q(col)} TO {Tr.Q(newName)}", null);
                            Run("UPDATE __identity SET col = $n WHERE tbl = $t AND col = $o COLLATE NOCASE", new() { ["$n"] = newName, ["$t"] = tbl.ToUpperInvariant(), ["$o"] = parts[^1] });
                        }
                    }
                    else
                    {
                        string old = parts[^1];
                        if (TableExists(old))
                        {
                            if (old != newName)
                            {
                                EnsureMeta();
                                string via = old.Equals(newName, StringComparison.OrdinalIgnoreCase) ? newName + "__tmp" : null;
                                if (via != null) { Run($"ALTER TABLE {Tr.Q(old)} RENAME TO {Tr.Q(via)}", null); old = via; }
                                Run($"ALTER TABLE {Tr.Q(old)} RENAME TO {Tr.Q(newName)}", null);
                                Run("UPDATE __identity SET tbl = $n WHERE tbl = $o", new() { ["$n"] = newName.ToUpperInvariant(), ["$o"] = parts[^1].ToUpperInvariant() });
                                Run($"DROP TRIGGER IF EXISTS {Tr.Q("__ident_" + parts[^1])}", null);
                                if (IdentityCol(newName) is string ic) IdentityTrigger(newName, ic, false);
                            }
                        }
                        else if (Run("UPDATE __modules SET name = $n WHERE name = $o", new() { ["$n"] = newName, ["$o"] = old }) == 0)
                            throw new SqlErr(15248, "Either the parameter @objname is ambiguous or the claimed @objtype (OBJECT) is wrong.", 11);
                    }
                    InvalidateCols();
                    Out.Message(false, 15477, "Caution: Changing any part of an object name could break scripts and stored procedures.", 10);
                    return 0;
                }
            case "sp_fulltext_service":
                {
                    string action = ArgS(args, 0, "action"); var v = ArgV(args, 1, "value");
                    if (action != null && v != null) { Server.State.Config[action] = Conv.ToLong(v) ?? 0; Server.Save(); }
                    return 0;
                }
            case "sp_fulltext_database": return 0;
            case "sp_fulltext_catalog":
                {
                    string cat = ArgS(args, 0, "ftcat"), action = ArgS(args, 1, "action");
                    var d = Server.FindDb(Db);
                    if (action != null && action.Equals("create", StringComparison.OrdinalIgnoreCase) && !d.FullTextCatalogs.Contains(cat, StringComparer.OrdinalIgnoreCase)) d.FullTextCatalogs.Add(cat);
                    Server.Save(); return 0;
                }
            case "sp_who":
            case "sp_who2":
                {
                    var r = new ResultSet();
                    foreach (var (n, t) in new[] { ("spid", new TypeInfo(SqlT.SmallInt)), ("ecid", new TypeInfo(SqlT.SmallInt)), ("status", TypeInfo.NVarChar), ("loginame", TypeInfo.NVarChar), ("hostname", TypeInfo.NVarChar), ("blk", new TypeInfo(SqlT.Char, 5)), ("dbname", TypeInfo.NVarChar), ("cmd", TypeInfo.NVarChar) }) { r.Names.Add(n); r.Types.Add(t); }
                    foreach (var s in Server.Sessions()) r.Rows.Add(new object[] { (long)s.Spid, 0L, s.Status, s.Login, s.Host, "0", s.Db, s.LastCmd });
                    Out.ResultSet(r); Done(f, 0xC1, r.Rows.Count); return 0;
                }
            case "sp_helptext":
                {
                    var def = Conv.Str(Scalar("SELECT definition FROM __modules WHERE name = $n", new() { ["$n"] = SplitName(ArgS(args, 0, "objname") ?? "").Last() }));
                    if (def == null) throw new SqlErr(15009, $"The object '{ArgS(args, 0, "objname")}' does not exist in database '{Db}' or is invalid for this operation.", 16);
                    var r = new ResultSet(); r.Names.Add("Text"); r.Types.Add(TypeInfo.NVarChar);
                    foreach (var line in def.Split('\n')) r.Rows.Add(new object[] { line + "\n" });
                    Out.ResultSet(r); Done(f, 0xC1, r.Rows.Count); return 0;
                }
            case "sp_dboption": return 0;
            case "sp_msforeachtable": return 0;
            case "sp_tableoption": return 0;
            case "sp_addextendedproperty": return 0;
            case "sp_setapprole": return 0;
            case "sp_reset_connection": return 0;
            case "sp_helpdb":
                {
                    var r = new ResultSet();
                    foreach (var (n, t) in new[] { ("name", TypeInfo.NVarChar), ("db_size", TypeInfo.NVarChar), ("owner", TypeInfo.NVarChar), ("dbid", new TypeInfo(SqlT.SmallInt)), ("created", TypeInfo.NVarChar), ("status", TypeInfo.NVarChar), ("compatibility_level", new TypeInfo(SqlT.TinyInt)) }) { r.Names.Add(n); r.Types.Add(t); }
                    foreach (var d in Server.State.Databases) r.Rows.Add(new object[] { d.Name, $"{FileSize(d.DataFile) / 1048576.0:0.00} MB", d.Owner, d.Id, d.Created, "Status=" + d.State, (long)d.Compat });
                    Out.ResultSet(r); Done(f, 0xC1, r.Rows.Count); return 0;
                }
        }
        return null;
    }
}
