// Stands in for SQL Server: the instance itself - master's state (databases, files, logins, configuration),
// kept in DIR/master.json so a restart keeps it; sessions; server properties and messages.
using System.Text.Json;
using Microsoft.Data.Sqlite;

namespace SqlServerStandIn;

public sealed class DbFile { public string Name { get; set; } public string Path { get; set; } public string Type { get; set; } public string FileGroup { get; set; } }

public sealed class DbInfo
{
    public string Name { get; set; }
    public long Id { get; set; }
    public List<DbFile> Files { get; set; } = new();
    public string State { get; set; } = "ONLINE";
    public string UserAccess { get; set; } = "MULTI_USER";
    public string Collation { get; set; } = Server.DefaultCollation;
    public string Recovery { get; set; } = "FULL";
    public int Compat { get; set; } = 150;
    public string Created { get; set; } = Conv.DateStr(DateTime.Now);
    public string Owner { get; set; } = "sa";
    public Dictionary<string, string> Users { get; set; } = new(StringComparer.OrdinalIgnoreCase);
    public Dictionary<string, List<string>> RoleMembers { get; set; } = new(StringComparer.OrdinalIgnoreCase);
    public List<string> FileGroups { get; set; } = new();
    public Dictionary<string, string> FullTextTracking { get; set; } = new(StringComparer.OrdinalIgnoreCase);
    public List<string> FullTextCatalogs { get; set; } = new();
    public string LastFullBackup { get; set; }
    public bool System { get; set; }
    public string DataFile => Files.FirstOrDefault(f => f.Type == "ROWS")?.Path;
}

public sealed class LoginInfo
{
    public string Name { get; set; }
    public string Password { get; set; }
    public string DefaultDb { get; set; } = "master";
    public List<string> Roles { get; set; } = new();
    public bool Disabled { get; set; }
    public string Created { get; set; } = Conv.DateStr(DateTime.Now);
}

public sealed class MasterState
{
    public List<DbInfo> Databases { get; set; } = new();
    public List<LoginInfo> Logins { get; set; } = new();
    public Dictionary<string, long> Config { get; set; } = new(StringComparer.OrdinalIgnoreCase);
    public Dictionary<string, long> ConfigInUse { get; set; } = new(StringComparer.OrdinalIgnoreCase);
    public long NextDbId { get; set; } = 5;
}

public static class Server
{
    public const string DefaultCollation = "SQL_Latin1_General_CP1_CI_AS";
    public static string DataDir, Instance = "MELRANEX", Machine = Environment.MachineName.ToUpperInvariant();
    public static int Port;
    public static string Name => Machine + "\\" + Instance;
    public static string ServerName => Name;
    public const string Version = "15.0.2000.5";
    public static string VersionText => $"Microsoft SQL Server 2019 (RTM) - {Version} (X64) \n\tCopyright (C) 2019 Microsoft Corporation\n\tExpress Edition (64-bit) on Linux (stand-in over SQLite)\n";
    public static MasterState State = new();
    static readonly object lk = new();
    static readonly Dictionary<int, Session> sessions = new();
    static int nextSpid = 51;
    static long tranIds = 1;

    public static long NextTranId() => Interlocked.Increment(ref tranIds);

    public static void Load(string dir, string saPassword)
    {
        DataDir = Path.GetFullPath(dir);
        Directory.CreateDirectory(DataDir);
        string f = Path.Combine(DataDir, "master.json");
        if (File.Exists(f)) State = JsonSerializer.Deserialize<MasterState>(File.ReadAllText(f)) ?? new MasterState();
        foreach (var d in State.Databases) { d.Users = new(d.Users, StringComparer.OrdinalIgnoreCase); d.RoleMembers = new(d.RoleMembers, StringComparer.OrdinalIgnoreCase); d.FullTextTracking = new(d.FullTextTracking, StringComparer.OrdinalIgnoreCase); }
        State.Config = new(State.Config, StringComparer.OrdinalIgnoreCase);
        State.ConfigInUse = new(State.ConfigInUse, StringComparer.OrdinalIgnoreCase);
        var sa = State.Logins.FirstOrDefault(l => l.Name.Equals("sa", StringComparison.OrdinalIgnoreCase));
        if (sa == null) State.Logins.Add(sa = new LoginInfo { Name = "sa", Roles = new() { "sysadmin" } });
        if (saPassword != null) sa.Password = saPassword;
        int id = 1;
        foreach (var sys in new[] { "master", "tempdb", "model", "msdb" })
        {
            var db = State.Databases.FirstOrDefault(d => d.Name.Equals(sys, StringComparison.OrdinalIgnoreCase));
            if (db == null)
            {
                db = new DbInfo { Name = sys, Id = id, System = true, Recovery = "SIMPLE" };
                db.Files.Add(new DbFile { Name = sys == "master" ? "master" : sys == "tempdb" ? "tempdev" : sys + "dev", Path = Path.Combine(DataDir, sys + ".mdf"), Type = "ROWS", FileGroup = "PRIMARY" });
                db.Files.Add(new DbFile { Name = sys == "master" ? "mastlog" : sys == "tempdb" ? "templog" : sys + "log", Path = Path.Combine(DataDir, sys + "log.ldf"), Type = "LOG" });
                State.Databases.Add(db);
            }
            db.State = "ONLINE";
            if (sys == "tempdb") foreach (var fl in db.Files) if (File.Exists(fl.Path)) File.Delete(fl.Path);
            foreach (var fl in db.Files) if (fl.Type == "LOG" && !File.Exists(fl.Path)) File.WriteAllText(fl.Path, "log\n");
            id++;
        }
        foreach (var k in new[] { "filestream_access_level", "show advanced options", "clr enabled", "xp_cmdshell", "remote access" })
            if (!State.Config.ContainsKey(k)) { State.Config[k] = k == "remote access" ? 1 : 0; State.ConfigInUse[k] = State.Config[k]; }
        Save();
    }

    public static void Save()
    {
        lock (lk)
        {
            string f = Path.Combine(DataDir, "master.json");
            File.WriteAllText(f + ".tmp", JsonSerializer.Serialize(State, new JsonSerializerOptions { WriteIndented = true }));
            File.Move(f + ".tmp", f, true);
        }
    }

    public static SqliteConnection OpenSqlite(string file)
    {
        var dir = Path.GetDirectoryName(file);
        if (!string.IsNullOrEmpty(dir)) Directory.CreateDirectory(dir);
        var c = new SqliteConnection(new SqliteConnectionStringBuilder { DataSource = file, Pooling = false, DefaultTimeout = 60 }.ToString());
        c.Open();
        using var cmd = c.CreateCommand();
        cmd.CommandText = "PRAGMA busy_timeout = 60000; PRAGMA journal_mode = WAL; PRAGMA synchronous = NORMAL;";
        cmd.ExecuteNonQuery();
        return c;
    }

    /// <summary>Windows-style paths from the clients become paths on this machine.</summary>
    public static string NormPath(string p)
    {
        if (p == null) return null;
        p = p.Trim().Replace('\\', '/');
        var m = System.Text.RegularExpressions.Regex.Match(p, "^([A-Za-z]):/(.*)$");
        if (m.Success) p = Path.Combine(DataDir, "drive_" + char.ToLowerInvariant(m.Groups[1].Value[0]), m.Groups[2].Value);
        while (p.Contains("//")) p = p.Replace("//", "/");
        return p;
    }

    // ---------------- sessions ----------------
    public static int Register(Session s) { lock (lk) { while (sessions.ContainsKey(nextSpid)) nextSpid++; int id = nextSpid++; if (nextSpid > 32000) nextSpid = 51; sessions[id] = s; return id; } }
    public static void Unregister(Session s) { lock (lk) sessions.Remove(s.Spid); }
    public static List<Session> Sessions() { lock (lk) return sessions.Values.ToList(); }
    public static Session SessionById(int id) { lock (lk) return sessions.TryGetValue(id, out var s) ? s : null; }

    // ---------------- lookups ----------------
    public static DbInfo FindDb(string name) { lock (lk) return State.Databases.FirstOrDefault(d => d.Name.Equals(name?.Trim('[', ']'), StringComparison.OrdinalIgnoreCase)); }
    public static DbInfo DbById(long id) { lock (lk) return State.Databases.FirstOrDefault(d => d.Id == id); }
    public static LoginInfo FindLogin(string name) { lock (lk) return State.Logins.FirstOrDefault(l => l.Name.Equals(name, StringComparison.OrdinalIgnoreCase)); }

    public static LoginInfo CheckLogin(string user, string password)
    {
        var l = FindLogin(user);
        if (l == null || l.Disabled || l.Password != password) return null;
        return l;
    }

    /// <summary>SINGLE_USER: nobody else may be in the database.</summary>
    public static bool SingleUserTaken(DbInfo db, Session me)
        => db.UserAccess == "SINGLE_USER" && Sessions().Any(s => s != me && !s.Killed && s.Db != null && s.Db.Equals(db.Name, StringComparison.OrdinalIgnoreCase));

    public static bool HasDbAccess(string login, DbInfo db)
    {
        if (IsSrvRoleMember(login, "sysadmin") == 1L) return true;
        if (db.System) return true;
        if (db.Owner.Equals(login, StringComparison.OrdinalIgnoreCase)) return true;
        return db.Users.Values.Any(v => v.Equals(login, StringComparison.OrdinalIgnoreCase)) || db.Users.ContainsKey("guest");
    }

    public static long IsSrvRoleMember(string login, string role)
    {
        var l = FindLogin(login);
        if (l == null) return 0;
        if (l.Name.Equals("sa", StringComparison.OrdinalIgnoreCase)) return 1;
        return l.Roles.Any(r => r.Equals(role, StringComparison.OrdinalIgnoreCase) || r.Equals("sysadmin", StringComparison.OrdinalIgnoreCase) && role.Equals("public", StringComparison.OrdinalIgnoreCase)) || role.Equals("public", StringComparison.OrdinalIgnoreCase) ? 1 : 0;
    }

    public static object Property(string p, Session s) => p.ToLowerInvariant() switch
    {
        "productversion" => Version,
        "productlevel" => "RTM",
        "productmajorversion" => "15",
        "edition" => "Express Edition (64-bit)",
        "engineedition" => 4L,
        "servername" => ServerName,
        "instancename" => Instance,
        "machinename" => Machine,
        "computernamephysicalnetbios" => Machine,
        "collation" => DefaultCollation,
        "isfulltextinstalled" => 1L,
        "isintegratedsecurityonly" => 0L,
        "issingleuser" => 0L,
        "isclustered" => 0L,
        "filestreamconfiguredlevel" or "filestreameffectivelevel" => FilestreamSettings() is { } fs ? fs.Level : State.ConfigInUse.GetValueOrDefault("filestream_access_level"),
        "filestreamsharename" => FilestreamSettings() is { } fs && fs.Share.Length > 0 ? fs.Share : Instance,
        "processid" => (long)Environment.ProcessId,
        "lcid" => 1033L,
        "sqlcharset" => 1L,
        "sqlsortorder" => 52L,
        "buildclrversion" => "v4.0.30319",
        _ => null
    };

    // ---------------- FILESTREAM at the instance level ----------------
    // What SQL Server's configuration manager holds (set through the WMI stand-in's FilestreamSettings.EnableFilestream):
    // <services folder>/MSSQL$<instance>/FilestreamSettings.conf with EnableFilestream=, AccessLevel=0..3, ShareName=,
    // services folder = $MONO_SERVICES_PATH, else $MONO_REGISTRY_PATH/services, else /var/lib/mono/services.
    static string ServicesRoot()
    {
        var dir = Environment.GetEnvironmentVariable("MONO_SERVICES_PATH");
        if (!string.IsNullOrEmpty(dir)) return dir;
        var reg = Environment.GetEnvironmentVariable("MONO_REGISTRY_PATH");
        return string.IsNullOrEmpty(reg) ? "/var/lib/mono/services" : Path.Combine(reg, "services");
    }

    /// <summary>The instance's service folder (named MSSQL$instance, or whose service.conf says Name=MSSQL$instance); null when not registered.</summary>
    static string ServiceFolder()
    {
        string root = ServicesRoot(), name = "MSSQL$" + Instance;
        if (!Directory.Exists(root)) return null;
        var direct = Path.Combine(root, name);
        if (Directory.Exists(direct)) return direct;
        foreach (var d in Directory.GetDirectories(root))
        {
            var conf = Path.Combine(d, "service.conf");
            if (File.Exists(conf) && File.ReadAllLines(conf).Any(l => l.Trim().Equals("Name=" + name, StringComparison.OrdinalIgnoreCase))) return d;
        }
        return null;
    }

    /// <summary>The instance-level FILESTREAM setting, or null when none is recorded.</summary>
    public static (long Level, string Share)? FilestreamSettings()
    {
        var dir = ServiceFolder();
        var f = dir == null ? null : Path.Combine(dir, "FilestreamSettings.conf");
        if (f == null || !File.Exists(f)) return null;
        long level = 0; string share = ""; bool enabled = true;
        foreach (var line in File.ReadAllLines(f))
        {
            int eq = line.IndexOf('='); if (eq <= 0) continue;
            string k = line[..eq].Trim(), v = line[(eq + 1)..].Trim();
            if (k.Equals("AccessLevel", StringComparison.OrdinalIgnoreCase)) long.TryParse(v, out level);
            else if (k.Equals("ShareName", StringComparison.OrdinalIgnoreCase)) share = v;
            else if (k.Equals("EnableFilestream", StringComparison.OrdinalIgnoreCase)) enabled = !v.Equals("False", StringComparison.OrdinalIgnoreCase);
        }
        return (enabled ? level : 0, share);
    }

    /// <summary>RECONFIGURE installed T-SQL access level L: the instance level is raised to L where it was lower
    /// (kept as it is otherwise), recorded when the instance's service is registered.</summary>
    public static void InstallFilestreamLevel(long level)
    {
        var dir = ServiceFolder();
        if (dir == null) return;
        var cur = FilestreamSettings();
        if (cur != null && cur.Value.Level >= level) return;
        string share = cur?.Share is { Length: > 0 } sh ? sh : Instance;
        File.WriteAllLines(Path.Combine(dir, "FilestreamSettings.conf"), new[] { "EnableFilestream=" + (level > 0 ? "True" : "False"), "AccessLevel=" + level, "ShareName=" + share });
    }

    public static object DatabaseProperty(string db, string p)
    {
        var d = FindDb(db);
        if (d == null) return null;
        return p.ToLowerInvariant() switch
        {
            "collation" => d.Collation,
            "status" => d.State,
            "useraccess" => d.UserAccess,
            "recovery" => d.Recovery,
            "updateability" => "READ_WRITE",
            "isfulltextenabled" => 1L,
            "version" => 904L,
            "comparisonstyle" => 196609L,
            "lcid" => 1033L,
            "sqlsortorder" => 52L,
            "isautoshrink" or "isautoclose" => 0L,
            _ => null
        };
    }

    public static object FullTextServiceProperty(string p) => p.ToLowerInvariant() switch
    {
        "isfulltextinstalled" => 1L,
        "resourceusage" => 3L,
        "loadosresources" => State.Config.GetValueOrDefault("load_os_resources"),
        "verifysignature" => State.Config.GetValueOrDefault("verify_signature", 1),
        _ => 0L
    };

    public static string MessageText(int n) => null;

    // ---------------- SQL Browser (SSRP) ----------------
    // Every running stand-in notes its instance and port in a shared folder; whichever holds UDP 1434
    // answers with the newest live instance of the asked name (several stand-ins may run at once).
    static string BrowserDir => Path.Combine(Path.GetTempPath(), "sqlserver-standin-browser");

    static readonly List<IDisposable> signals = new();

    public static void RegisterInstance()
    {
        try
        {
            Directory.CreateDirectory(BrowserDir);
            string f = Path.Combine(BrowserDir, Instance.ToUpperInvariant() + "." + Environment.ProcessId);
            foreach (var old in Directory.GetFiles(BrowserDir))
                if (int.TryParse(Path.GetExtension(old).TrimStart('.'), out var pid) && !Directory.Exists("/proc/" + pid)) File.Delete(old);
            File.WriteAllText(f, Port.ToString());
            void Remove() { try { File.Delete(f); } catch { } }
            AppDomain.CurrentDomain.ProcessExit += (_, _) => Remove();
            signals.Add(System.Runtime.InteropServices.PosixSignalRegistration.Create(System.Runtime.InteropServices.PosixSignal.SIGTERM, _ => Remove()));
            signals.Add(System.Runtime.InteropServices.PosixSignalRegistration.Create(System.Runtime.InteropServices.PosixSignal.SIGINT, _ => Remove()));
        }
        catch (Exception ex) { Console.Error.WriteLine("[browser] cannot note the instance: " + ex.Message); }
    }

    static int? PortOf(string instance)
    {
        if (instance.Equals(Instance, StringComparison.OrdinalIgnoreCase) && !Directory.Exists(BrowserDir)) return Port;
        try
        {
            var best = Directory.GetFiles(BrowserDir, instance.ToUpperInvariant() + ".*")
                .Where(f => int.TryParse(Path.GetExtension(f).TrimStart('.'), out var pid) && Directory.Exists("/proc/" + pid))
                .OrderByDescending(File.GetLastWriteTimeUtc).FirstOrDefault();
            if (best != null && int.TryParse(File.ReadAllText(best).Trim(), out var p)) return p;
        }
        catch { }
        return instance.Equals(Instance, StringComparison.OrdinalIgnoreCase) ? Port : null;
    }

    public static void RunBrowser(int udpPort)
    {
        bool told = false;
        while (true)
        {
            try
            {
                using var udp = new System.Net.Sockets.UdpClient(new System.Net.IPEndPoint(System.Net.IPAddress.Loopback, udpPort));
                Console.Error.WriteLine($"[browser] answering SQL Browser requests on udp 127.0.0.1:{udpPort}");
                while (true)
                {
                    var ep = new System.Net.IPEndPoint(System.Net.IPAddress.Any, 0);
                    var req = udp.Receive(ref ep);
                    if (req.Length == 0) continue;
                    string inst = Instance;
                    if (req[0] == 0x04) inst = System.Text.Encoding.ASCII.GetString(req, 1, req.Length - 1).TrimEnd('\0');
                    else if (req[0] is not (0x02 or 0x03)) continue;
                    var port = PortOf(inst);
                    if (port == null) continue;
                    string text = $"ServerName;{Machine};InstanceName;{inst.ToUpperInvariant()};IsClustered;No;Version;{Version};tcp;{port};;";
                    var body = System.Text.Encoding.ASCII.GetBytes(text);
                    var resp = new byte[3 + body.Length];
                    resp[0] = 0x05; resp[1] = (byte)body.Length; resp[2] = (byte)(body.Length >> 8);
                    body.CopyTo(resp, 3);
                    udp.Send(resp, resp.Length, ep);
                }
            }
            catch (System.Net.Sockets.SocketException ex)
            {
                if (!told) Console.Error.WriteLine($"[browser] udp {udpPort} is taken ({ex.Message}); the stand-in holding it answers for this one");
                told = true;
                Thread.Sleep(1000);
            }
        }
    }
}
