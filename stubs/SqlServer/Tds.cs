// Stands in for SQL Server: the TDS 7.4 protocol (PRELOGIN, LOGIN7, SQL batch, RPC, transaction
// manager requests, attention) as spoken by the managed System.Data.SqlClient of Mono.
using System.Net.Sockets;
using System.Text;

namespace SqlServerStandIn;

public sealed class ResultSet
{
    public List<string> Names = new();
    public List<TypeInfo> Types = new();
    public List<object[]> Rows = new();
}

public sealed class RpcParam
{
    public string Name; public TypeInfo Type; public object Value; public bool Output; public bool IsDefault;
}

/// <summary>Collects the tokens of one response and sends them as packets.</summary>
public sealed class TdsOut
{
    readonly MemoryStream ms = new();
    public readonly BinaryWriter W;
    public static readonly byte[] Collation = { 0x09, 0x04, 0xD0, 0x00, 0x34 };
    public bool HadError;
    public TdsOut() { W = new BinaryWriter(ms, Encoding.Unicode); }

    public void BVarChar(string s) { s ??= ""; W.Write((byte)s.Length); W.Write(Encoding.Unicode.GetBytes(s)); }
    public void UsVarChar(string s) { s ??= ""; W.Write((ushort)s.Length); W.Write(Encoding.Unicode.GetBytes(s)); }

    void Token(byte tok, Action<BinaryWriter> body)
    {
        var m = new MemoryStream(); var w = new BinaryWriter(m, Encoding.Unicode);
        body(w); w.Flush();
        W.Write(tok); W.Write((ushort)m.Length); W.Write(m.ToArray());
    }
    static void BV(BinaryWriter w, string s) { s ??= ""; w.Write((byte)s.Length); w.Write(Encoding.Unicode.GetBytes(s)); }
    static void UV(BinaryWriter w, string s) { s ??= ""; w.Write((ushort)s.Length); w.Write(Encoding.Unicode.GetBytes(s)); }

    public void EnvChange(byte type, string newV, string oldV) => Token(0xE3, w => { w.Write(type); BV(w, newV); BV(w, oldV); });
    public void EnvChangeBytes(byte type, byte[] newV, byte[] oldV) => Token(0xE3, w =>
    {
        w.Write(type); w.Write((byte)(newV?.Length ?? 0)); if (newV != null) w.Write(newV);
        w.Write((byte)(oldV?.Length ?? 0)); if (oldV != null) w.Write(oldV);
    });

    public void Message(bool error, int number, string msg, byte cls, byte state = 1, string proc = "", int line = 1)
    {
        if (error) HadError = true;
        Token(error ? (byte)0xAA : (byte)0xAB, w =>
        {
            w.Write(number); w.Write(state); w.Write(cls); UV(w, msg); BV(w, Server.Name); BV(w, proc); w.Write(line);
        });
    }

    public void LoginAck()
    {
        Token(0xAD, w =>
        {
            w.Write((byte)1); w.Write(new byte[] { 0x74, 0x00, 0x00, 0x04 });
            BV(w, "Microsoft SQL Server"); w.Write(new byte[] { 15, 0, 0x07, 0xD0 });
        });
    }

    public void Done(byte tok, ushort status, ushort curCmd, long count)
    {
        W.Write(tok); W.Write(status); W.Write(curCmd); W.Write((ulong)count);
    }

    public void ReturnStatus(int v) { W.Write((byte)0x79); W.Write(v); }

    public void ReturnValue(ushort ordinal, string name, TypeInfo t, object v)
    {
        W.Write((byte)0xAC); W.Write(ordinal); BVarChar(name); W.Write((byte)1);
        W.Write(0u); W.Write((ushort)0x0001);
        var wt = WireType(t, v == null ? null : new List<object[]> { new[] { v } }, 0);
        WriteTypeInfo(wt);
        WriteValue(wt, v);
    }

    // Types on the wire: every string is NVARCHAR (4000 or max), every binary VARBINARY.
    public sealed class Wire { public byte Tok; public int Len; public byte Prec, Scale; public bool Plp; public TypeInfo T; }

    public static Wire WireType(TypeInfo t, List<object[]> rows, int col)
    {
        t ??= TypeInfo.NVarChar;
        var w = new Wire { T = t };
        switch (t.T)
        {
            case SqlT.Int: w.Tok = 0x26; w.Len = 4; break;
            case SqlT.BigInt: w.Tok = 0x26; w.Len = 8; break;
            case SqlT.SmallInt: w.Tok = 0x26; w.Len = 2; break;
            case SqlT.TinyInt: w.Tok = 0x26; w.Len = 1; break;
            case SqlT.Bit: w.Tok = 0x68; w.Len = 1; break;
            case SqlT.Float: w.Tok = 0x6D; w.Len = 8; break;
            case SqlT.Real: w.Tok = 0x6D; w.Len = 8; w.T = TypeInfo.Float; break;
            case SqlT.Decimal: w.Tok = 0x6A; w.Len = 17; w.Prec = Math.Max((byte)1, Math.Min((byte)38, t.Prec)); w.Scale = Math.Min(t.Scale, w.Prec); break;
            case SqlT.Money: w.Tok = 0x6A; w.Len = 17; w.Prec = 19; w.Scale = 4; break;
            case SqlT.DateTime: w.Tok = 0x6F; w.Len = 8; break;
            case SqlT.Date: w.Tok = 0x28; break;
            case SqlT.Guid: w.Tok = 0x24; w.Len = 16; break;
            case SqlT.VarBinary: case SqlT.Binary: case SqlT.Image:
                w.Tok = 0xA5; w.Plp = t.Len < 0 || t.Len > 8000 || t.T == SqlT.Image; w.Len = w.Plp ? 0xFFFF : 8000;
                if (!w.Plp && rows != null && rows.Any(r => r[col] is byte[] b && b.Length > 8000)) { w.Plp = true; w.Len = 0xFFFF; }
                break;
            default:
                w.Tok = 0xE7; w.Plp = t.Len < 0 || t.Len > 4000 || t.T is SqlT.Text or SqlT.NText or SqlT.Xml; w.Len = w.Plp ? 0xFFFF : 8000;
                if (!w.Plp && rows != null && rows.Any(r => r[col] is string s && s.Length > 4000)) { w.Plp = true; w.Len = 0xFFFF; }
                if (t.T is SqlT.Time or SqlT.Variant) w.T = TypeInfo.NVarChar;
                break;
        }
        return w;
    }

    public void WriteTypeInfo(Wire w)
    {
        W.Write(w.Tok);
        switch (w.Tok)
        {
            case 0x26: case 0x68: case 0x6D: case 0x6F: case 0x24: W.Write((byte)w.Len); break;
            case 0x6A: W.Write((byte)w.Len); W.Write(w.Prec); W.Write(w.Scale); break;
            case 0x28: break;
            case 0xA5: W.Write((ushort)w.Len); break;
            case 0xE7: W.Write((ushort)w.Len); W.Write(Collation); break;
        }
    }

    public void ColMetadata(ResultSet rs, List<Wire> wires)
    {
        W.Write((byte)0x81); W.Write((ushort)rs.Names.Count);
        for (int i = 0; i < rs.Names.Count; i++)
        {
            W.Write(0u); W.Write((ushort)0x0009);
            WriteTypeInfo(wires[i]);
            BVarChar(rs.Names[i] ?? "");
        }
    }

    public void Row(object[] row, List<Wire> wires)
    {
        W.Write((byte)0xD1);
        for (int i = 0; i < wires.Count; i++) WriteValue(wires[i], row[i]);
    }

    public void WriteValue(Wire w, object v)
    {
        object cv;
        try { cv = Conv.ToClient(w.T, v); }
        catch (SqlErr) { cv = w.T.IsString ? Conv.Str(v) : null; if (cv == null && !w.T.IsString) v = null; }
        if (v == null) cv = null;
        switch (w.Tok)
        {
            case 0x26:
                if (cv == null) { W.Write((byte)0); break; }
                long l = (long)cv; W.Write((byte)w.Len);
                if (w.Len == 1) W.Write((byte)l); else if (w.Len == 2) W.Write((short)l); else if (w.Len == 4) W.Write((int)l); else W.Write(l);
                break;
            case 0x68: if (cv == null) W.Write((byte)0); else { W.Write((byte)1); W.Write((bool)cv ? (byte)1 : (byte)0); } break;
            case 0x6D: if (cv == null) W.Write((byte)0); else { W.Write((byte)8); W.Write((double)cv); } break;
            case 0x6A:
                if (cv == null) { W.Write((byte)0); break; }
                {
                    decimal d = Math.Round((decimal)cv, w.Scale, MidpointRounding.AwayFromZero);
                    decimal scaled = Math.Abs(d); for (int i = 0; i < w.Scale; i++) scaled *= 10;
                    var bi = new System.Numerics.BigInteger(decimal.Truncate(scaled));
                    var bytes = bi.ToByteArray(); var buf = new byte[16]; Array.Copy(bytes, buf, Math.Min(16, bytes.Length));
                    W.Write((byte)17); W.Write(d >= 0 ? (byte)1 : (byte)0); W.Write(buf);
                }
                break;
            case 0x6F:
                if (cv == null) { W.Write((byte)0); break; }
                {
                    var dt = (DateTime)cv; var days = (int)(dt.Date - Conv.Base1900).TotalDays;
                    var ticks = (uint)Math.Round(dt.TimeOfDay.TotalMilliseconds * 0.3);
                    W.Write((byte)8); W.Write(days); W.Write(ticks);
                }
                break;
            case 0x28:
                if (cv == null) { W.Write((byte)0); break; }
                {
                    int days = (int)(((DateTime)cv).Date - DateTime.MinValue).TotalDays;
                    W.Write((byte)3); W.Write((byte)(days & 0xFF)); W.Write((byte)((days >> 8) & 0xFF)); W.Write((byte)((days >> 16) & 0xFF));
                }
                break;
            case 0x24: if (cv == null) W.Write((byte)0); else { W.Write((byte)16); W.Write(((Guid)cv).ToByteArray()); } break;
            case 0xA5: case 0xE7:
                {
                    byte[] data = cv == null ? null : w.Tok == 0xA5 ? (byte[])cv : Encoding.Unicode.GetBytes((string)cv);
                    if (w.Plp)
                    {
                        if (data == null) { W.Write(ulong.MaxValue); break; }
                        W.Write((ulong)data.Length);
                        if (data.Length > 0) { W.Write((uint)data.Length); W.Write(data); }
                        W.Write(0u);
                    }
                    else
                    {
                        if (data == null) { W.Write((ushort)0xFFFF); break; }
                        if (data.Length > 8000) data = data[..8000];
                        W.Write((ushort)data.Length); W.Write(data);
                    }
                }
                break;
        }
    }

    public void ResultSet(ResultSet rs)
    {
        var wires = new List<Wire>();
        for (int i = 0; i < rs.Names.Count; i++) wires.Add(WireType(rs.Types[i], rs.Rows, i));
        ColMetadata(rs, wires);
        foreach (var r in rs.Rows) Row(r, wires);
    }

    public void Send(Stream s, byte type = 0x04, int packetSize = 4096)
    {
        W.Flush();
        var data = ms.ToArray();
        int off = 0; byte id = 1;
        do
        {
            int n = Math.Min(packetSize - 8, data.Length - off);
            bool last = off + n >= data.Length;
            var hdr = new byte[8];
            hdr[0] = type; hdr[1] = (byte)(last ? 1 : 0);
            hdr[2] = (byte)((n + 8) >> 8); hdr[3] = (byte)(n + 8);
            hdr[6] = id++;
            s.Write(hdr, 0, 8); s.Write(data, off, n);
            off += n;
        } while (off < data.Length);
        s.Flush();
        ms.SetLength(0);
    }
}

/// <summary>One client connection.</summary>
public sealed class TdsConnection
{
    readonly TcpClient client; readonly NetworkStream ns;
    Session session;
    int packetSize = 4096;
    public TdsConnection(TcpClient c) { client = c; ns = c.GetStream(); }

    bool ReadExact(byte[] buf, int n)
    {
        int off = 0;
        while (off < n) { int r = ns.Read(buf, off, n - off); if (r <= 0) return false; off += r; }
        return true;
    }

    bool resetRequested;

    (byte type, byte[] data) ReadMessage()
    {
        var body = new MemoryStream(); var hdr = new byte[8]; byte type = 0; bool first = true;
        while (true)
        {
            if (!ReadExact(hdr, 8)) return (0, null);
            type = hdr[0];
            if (first && (hdr[1] & 0x18) != 0) resetRequested = true;
            first = false;
            int len = (hdr[2] << 8) | hdr[3];
            var buf = new byte[len - 8];
            if (!ReadExact(buf, len - 8)) return (0, null);
            body.Write(buf);
            if ((hdr[1] & 1) != 0) break;
        }
        return (type, body.ToArray());
    }

    public void Run()
    {
        try
        {
            while (true)
            {
                var (type, data) = ReadMessage();
                if (data == null) break;
                if (session != null && session.Killed) break;
                if (resetRequested && session != null && type is 0x01 or 0x03 or 0x0E)
                {
                    resetRequested = false;
                    var o = new TdsOut();
                    session.Reset(o);
                    session.PendingOut = o;
                }
                switch (type)
                {
                    case 0x12: PreLogin(data); break;
                    case 0x10: if (!Login(data)) return; break;
                    case 0x01: Batch(data); break;
                    case 0x03: Rpc(data); break;
                    case 0x0E: TransMgr(data); break;
                    case 0x06: { var o = new TdsOut(); o.Done(0xFD, 0x20, 0, 0); o.Send(ns, 0x04, packetSize); break; }
                    default: Console.Error.WriteLine($"[tds] unhandled packet type {type:X2}"); break;
                }
            }
        }
        catch (IOException ex) when (session == null || session.Killed || ex.InnerException is System.Net.Sockets.SocketException) { }
        catch (ObjectDisposedException) { }
        catch (Exception ex) { Console.Error.WriteLine("[tds] connection dropped: " + ex); }
        finally
        {
            session?.Close();
            try { client.Close(); } catch { }
        }
    }

    public void Kill() { try { client.Close(); } catch { } }

    void PreLogin(byte[] data)
    {
        var opts = new List<(byte tok, byte[] val)>
        {
            (0, new byte[] { 15, 0, 0x07, 0xD0, 0, 0 }), (1, new byte[] { 2 }), (2, new byte[] { 0 }), (3, Array.Empty<byte>()), (4, new byte[] { 0 })
        };
        var o = new TdsOut(); var w = o.W;
        int off = opts.Count * 5 + 1;
        foreach (var (tok, val) in opts) { w.Write(tok); w.Write((byte)(off >> 8)); w.Write((byte)off); w.Write((byte)(val.Length >> 8)); w.Write((byte)val.Length); off += val.Length; }
        w.Write((byte)0xFF);
        foreach (var (_, val) in opts) w.Write(val);
        o.Send(ns, 0x04, packetSize);
    }

    static string Ucs(byte[] d, int offPos)
    {
        int ib = BitConverter.ToUInt16(d, offPos), cch = BitConverter.ToUInt16(d, offPos + 2);
        return cch == 0 ? "" : Encoding.Unicode.GetString(d, ib, cch * 2);
    }

    bool Login(byte[] d)
    {
        string host = Ucs(d, 36), user = Ucs(d, 40), app = Ucs(d, 48), db = Ucs(d, 68);
        int ib = BitConverter.ToUInt16(d, 44), cch = BitConverter.ToUInt16(d, 46);
        var pw = new byte[cch * 2];
        for (int i = 0; i < pw.Length; i++) { byte b = (byte)(d[ib + i] ^ 0xA5); pw[i] = (byte)((b >> 4) | (b << 4)); }
        string password = Encoding.Unicode.GetString(pw);
        var o = new TdsOut();
        var login = Server.CheckLogin(user, password);
        if (login == null)
        {
            o.Message(true, 18456, $"Login failed for user '{user}'.", 14, 1, "", 1);
            o.Done(0xFD, 0x02, 0, 0); o.Send(ns, 0x04, packetSize);
            client.Close(); return false;
        }
        if (string.IsNullOrEmpty(db)) db = login.DefaultDb ?? "master";
        var dbi = Server.FindDb(db);
        if (dbi == null || dbi.State != "ONLINE")
        {
            o.Message(true, 4060, $"Cannot open database \"{db}\" requested by the login. The login failed.", 11, 1, "", 1);
            o.Message(true, 18456, $"Login failed for user '{user}'.", 14, 1, "", 1);
            o.Done(0xFD, 0x02, 0, 0); o.Send(ns, 0x04, packetSize);
            client.Close(); return false;
        }
        if (!Server.HasDbAccess(login.Name, dbi))
        {
            o.Message(true, 4060, $"Cannot open database \"{db}\" requested by the login. The login failed.", 11, 1, "", 1);
            o.Message(true, 18456, $"Login failed for user '{user}'.", 14, 1, "", 1);
            o.Done(0xFD, 0x02, 0, 0); o.Send(ns, 0x04, packetSize);
            client.Close(); return false;
        }
        if (Server.SingleUserTaken(dbi, null))
        {
            o.Message(true, 924, $"Database '{dbi.Name}' is already open and can only have one user at a time.", 14, 1, "", 1);
            o.Message(true, 4060, $"Cannot open database \"{db}\" requested by the login. The login failed.", 11, 1, "", 1);
            o.Message(true, 18456, $"Login failed for user '{user}'.", 14, 1, "", 1);
            o.Done(0xFD, 0x02, 0, 0); o.Send(ns, 0x04, packetSize);
            client.Close(); return false;
        }
        session = new Session(this, login.Name, host, app);
        session.Db = dbi.Name; session.InitialDb = dbi.Name;
        o.EnvChange(1, dbi.Name, "master");
        o.Message(false, 5701, $"Changed database context to '{dbi.Name}'.", 0, 2);
        o.EnvChangeBytes(7, TdsOut.Collation, null);
        o.EnvChange(2, "us_english", "");
        o.Message(false, 5703, "Changed language setting to us_english.", 0, 1);
        o.EnvChange(4, "4096", "4096");
        o.LoginAck();
        o.Done(0xFD, 0, 0, 0);
        o.Send(ns, 0x04, packetSize);
        return true;
    }

    static int SkipAllHeaders(byte[] d)
    {
        if (d.Length < 4) return 0;
        int total = BitConverter.ToInt32(d, 0);
        return total >= 4 && total <= d.Length ? total : 0;
    }

    void Batch(byte[] d)
    {
        int off = SkipAllHeaders(d);
        string sql = Encoding.Unicode.GetString(d, off, d.Length - off);
        var o = session.TakeOut();
        session.ExecBatch(sql, null);
        o.Send(ns, 0x04, packetSize);
    }

    void TransMgr(byte[] d)
    {
        int off = SkipAllHeaders(d);
        int req = BitConverter.ToUInt16(d, off);
        var o = session.TakeOut();
        try
        {
            switch (req)
            {
                case 5: session.BeginTran(); o.EnvChangeBytes(8, BitConverter.GetBytes(session.TranId), null); break;
                case 7:
                    {
                        var old = BitConverter.GetBytes(session.TranId);
                        session.CommitTran(true); o.EnvChangeBytes(9, null, old);
                        // "commit and begin" flag
                        int p = off + 2; int nl = d[p]; p += 1 + nl * 2;
                        if (p < d.Length && (d[p] & 1) != 0) { session.BeginTran(); o.EnvChangeBytes(8, BitConverter.GetBytes(session.TranId), null); }
                        break;
                    }
                case 8:
                    {
                        var old = BitConverter.GetBytes(session.TranId);
                        session.RollbackTran(); o.EnvChangeBytes(10, null, old);
                        int p = off + 2; int nl = d[p]; p += 1 + nl * 2;
                        if (p < d.Length && (d[p] & 1) != 0) { session.BeginTran(); o.EnvChangeBytes(8, BitConverter.GetBytes(session.TranId), null); }
                        break;
                    }
                case 0: break;
                default: o.Message(true, 3971, "The server failed to resume the transaction.", 16); break;
            }
        }
        catch (SqlErr e) { o.Message(true, e.Number, e.Message, e.Class, e.State); }
        o.Done(0xFD, (ushort)(o.HadError ? 2 : 0), 0, 0);
        o.Send(ns, 0x04, packetSize);
    }

    // ---------------- RPC ----------------
    void Rpc(byte[] d)
    {
        var o = session.TakeOut();
        try { RpcCalls(d); }
        catch (Exception ex) when (ex is InvalidDataException or ArgumentException or IndexOutOfRangeException)
        {
            Console.Error.WriteLine("[tds] bad RPC request: " + ex.Message);
            o.Message(true, 8016, "The incoming tabular data stream (TDS) remote procedure call (RPC) protocol stream is incorrect. " + ex.Message, 16);
            o.Done(0xFE, 0x02, 0, 0);
        }
        o.Send(ns, 0x04, packetSize);
    }

    void RpcCalls(byte[] d)
    {
        int p = SkipAllHeaders(d);
        while (p < d.Length)
        {
            string name; int procId = 0;
            int nl = BitConverter.ToUInt16(d, p); p += 2;
            if (nl == 0xFFFF) { procId = BitConverter.ToUInt16(d, p); p += 2; name = procId switch { 10 => "sp_executesql", 11 => "sp_prepare", 12 => "sp_execute", 13 => "sp_prepexec", 15 => "sp_unprepare", _ => "proc" + procId }; }
            else { name = Encoding.Unicode.GetString(d, p, nl * 2); p += nl * 2; }
            p += 2; // option flags
            var pars = new List<RpcParam>();
            while (p < d.Length && d[p] != 0x80 && d[p] != 0xFF && d[p] != 0xFE)
            {
                var rp = new RpcParam();
                int pn = d[p++]; rp.Name = Encoding.Unicode.GetString(d, p, pn * 2); p += pn * 2;
                byte status = d[p++]; rp.Output = (status & 1) != 0; rp.IsDefault = (status & 2) != 0;
                rp.Type = ReadTypeInfo(d, ref p, out var tok, out var plp);
                rp.Value = Conv.FromClient(ReadValue(d, ref p, tok, plp, rp.Type));
                pars.Add(rp);
            }
            session.ExecRpc(name, pars);
            if (p < d.Length) p++; // batch separator
        }
    }

    static TypeInfo ReadTypeInfo(byte[] d, ref int p, out byte tok, out bool plp)
    {
        tok = d[p++]; plp = false;
        switch (tok)
        {
            case 0x30: return new TypeInfo(SqlT.TinyInt);
            case 0x32: return new TypeInfo(SqlT.Bit);
            case 0x34: return new TypeInfo(SqlT.SmallInt);
            case 0x38: return new TypeInfo(SqlT.Int);
            case 0x7F: return new TypeInfo(SqlT.BigInt);
            case 0x3B: return new TypeInfo(SqlT.Real);
            case 0x3E: return new TypeInfo(SqlT.Float);
            case 0x3D: case 0x3A: return new TypeInfo(SqlT.DateTime);
            case 0x3C: case 0x7A: return new TypeInfo(SqlT.Money);
            case 0x1F: return new TypeInfo(SqlT.NVarChar, 1);
            case 0x26: { int l = d[p++]; return new TypeInfo(l switch { 1 => SqlT.TinyInt, 2 => SqlT.SmallInt, 4 => SqlT.Int, _ => SqlT.BigInt }); }
            case 0x68: p++; return new TypeInfo(SqlT.Bit);
            case 0x6D: { int l = d[p++]; return new TypeInfo(l == 4 ? SqlT.Real : SqlT.Float); }
            case 0x6E: p++; return new TypeInfo(SqlT.Money);
            case 0x6F: p++; return new TypeInfo(SqlT.DateTime);
            case 0x24: p++; return new TypeInfo(SqlT.Guid);
            case 0x6A: case 0x6C: case 0x37: case 0x3F: { p++; byte pr = d[p++], sc = d[p++]; return new TypeInfo(SqlT.Decimal, 0, pr, sc); }
            case 0x28: return new TypeInfo(SqlT.Date);
            case 0x29: p++; return new TypeInfo(SqlT.Time);
            case 0x2A: case 0x2B: p++; return new TypeInfo(SqlT.DateTime);
            case 0xA5: case 0xAD: case 0xA7: case 0xAF: case 0xE7: case 0xEF:
                {
                    int l = BitConverter.ToUInt16(d, p); p += 2;
                    if (tok is 0xA7 or 0xAF or 0xE7 or 0xEF) p += 5;
                    plp = l == 0xFFFF;
                    var t = tok switch { 0xA5 => SqlT.VarBinary, 0xAD => SqlT.Binary, 0xA7 => SqlT.VarChar, 0xAF => SqlT.Char, 0xE7 => SqlT.NVarChar, _ => SqlT.NChar };
                    int len = plp ? -1 : (tok is 0xE7 or 0xEF ? l / 2 : l);
                    return new TypeInfo(t, len);
                }
            case 0x23: case 0x63: case 0x22:
                {
                    p += 4; if (tok != 0x22) p += 5;
                    return new TypeInfo(tok == 0x23 ? SqlT.Text : tok == 0x63 ? SqlT.NText : SqlT.Image, -1);
                }
            case 0xF1: { byte schema = d[p++]; if (schema != 0) { int n1 = d[p++]; p += n1 * 2; int n2 = d[p++]; p += n2 * 2; int n3 = BitConverter.ToUInt16(d, p); p += 2 + n3 * 2; } plp = true; return new TypeInfo(SqlT.Xml, -1); }
            default: throw new InvalidDataException($"unsupported parameter type 0x{tok:X2}");
        }
    }

    static byte[] ReadPlp(byte[] d, ref int p)
    {
        ulong total = BitConverter.ToUInt64(d, p); p += 8;
        if (total == ulong.MaxValue) return null;
        var ms = new MemoryStream();
        while (true)
        {
            int n = BitConverter.ToInt32(d, p); p += 4;
            if (n == 0) break;
            ms.Write(d, p, n); p += n;
        }
        return ms.ToArray();
    }

    static Encoding Ansi()
    {
        try { return Encoding.GetEncoding(1252); } catch { return Encoding.Latin1; }
    }

    static object ReadValue(byte[] d, ref int p, byte tok, bool plp, TypeInfo t)
    {
        switch (tok)
        {
            case 0x30: return d[p++];
            case 0x32: return d[p++] != 0;
            case 0x34: { var v = BitConverter.ToInt16(d, p); p += 2; return v; }
            case 0x38: { var v = BitConverter.ToInt32(d, p); p += 4; return v; }
            case 0x7F: { var v = BitConverter.ToInt64(d, p); p += 8; return v; }
            case 0x3B: { var v = BitConverter.ToSingle(d, p); p += 4; return (double)v; }
            case 0x3E: { var v = BitConverter.ToDouble(d, p); p += 8; return v; }
            case 0x1F: return null;
        }
        if (plp)
        {
            var b = ReadPlp(d, ref p);
            if (b == null) return null;
            return t.T switch { SqlT.VarBinary or SqlT.Binary or SqlT.Image => b, SqlT.VarChar or SqlT.Char or SqlT.Text => Ansi().GetString(b), _ => Encoding.Unicode.GetString(b) };
        }
        if (tok is 0xA5 or 0xAD or 0xA7 or 0xAF or 0xE7 or 0xEF)
        {
            int l = BitConverter.ToUInt16(d, p); p += 2;
            if (l == 0xFFFF) return null;
            var b = d[p..(p + l)]; p += l;
            return tok switch { 0xA5 or 0xAD => b, 0xA7 or 0xAF => Ansi().GetString(b), _ => Encoding.Unicode.GetString(b) };
        }
        if (tok is 0x23 or 0x63 or 0x22)
        {
            int l = BitConverter.ToInt32(d, p); p += 4;
            if (l < 0) return null;
            var b = d[p..(p + l)]; p += l;
            return tok == 0x22 ? b : tok == 0x23 ? Ansi().GetString(b) : Encoding.Unicode.GetString(b);
        }
        int len = d[p++];
        if (len == 0) return null;
        int s = p; p += len;
        switch (tok)
        {
            case 0x26: return len switch { 1 => (long)d[s], 2 => (long)BitConverter.ToInt16(d, s), 4 => (long)BitConverter.ToInt32(d, s), _ => BitConverter.ToInt64(d, s) };
            case 0x68: return d[s] != 0;
            case 0x6D: return len == 4 ? BitConverter.ToSingle(d, s) : BitConverter.ToDouble(d, s);
            case 0x6E: case 0x3C: case 0x7A:
                if (len == 4) return BitConverter.ToInt32(d, s) / 10000m;
                return (((long)BitConverter.ToInt32(d, s) << 32) | BitConverter.ToUInt32(d, s + 4)) / 10000m;
            case 0x6F:
                if (len == 4) return Conv.Base1900.AddDays(BitConverter.ToUInt16(d, s)).AddMinutes(BitConverter.ToUInt16(d, s + 2));
                return Conv.Base1900.AddDays(BitConverter.ToInt32(d, s)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(d, s + 4) / 0.3));
            case 0x24: return new Guid(d[s..(s + 16)]);
            case 0x6A: case 0x6C: case 0x37: case 0x3F:
                {
                    var mag = new System.Numerics.BigInteger(d[(s + 1)..(s + len)], isUnsigned: true);
                    decimal v = (decimal)mag; for (int i = 0; i < t.Scale; i++) v /= 10;
                    return d[s] == 1 ? v : -v;
                }
            case 0x28: return DateTime.MinValue.AddDays(d[s] | (d[s + 1] << 8) | (d[s + 2] << 16));
            case 0x29: case 0x2A: case 0x2B:
                {
                    int tl = t.T == SqlT.Time ? len : (tok == 0x2A ? len - 3 : len - 5);
                    ulong ticks = 0; for (int i = tl - 1; i >= 0; i--) ticks = (ticks << 8) | d[s + i];
                    int scale = 7; // client sends scale 7 by default
                    double secs = ticks / Math.Pow(10, scale);
                    if (tok == 0x29) return TimeSpan.FromSeconds(secs);
                    int ds = s + tl; var date = DateTime.MinValue.AddDays(d[ds] | (d[ds + 1] << 8) | (d[ds + 2] << 16));
                    return date.AddSeconds(secs);
                }
        }
        return null;
    }
}
