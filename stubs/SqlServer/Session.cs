// Stand-in for Microsoft SQL Server: not the real product. One client connection: TDS requests run on SQLite.
using System.Net.Sockets;
using System.Text.RegularExpressions;
using Microsoft.Data.Sqlite;
using SQLitePCL;
namespace SqlServerStandIn;

static class Engine
{
    public static string DataDir;
    /// <summary>The source folder of the stand-in (holds Data/ and Procedures/), found upwards from the program.</summary>
    public static readonly string Home = FindHome();
    static string FindHome()
    {
        for (var d = new DirectoryInfo(AppContext.BaseDirectory); d != null; d = d.Parent)
            if (File.Exists(Path.Combine(d.FullName, "SqlServerStandIn.csproj"))) return d.FullName;
        return AppContext.BaseDirectory;
    }
    public static readonly object CreateLock = new();
    public static long TxSeq;
}

/// <summary>A declared parameter of a procedure or of sp_executesql.</summary>
sealed class Par { public string Name; public TT Type; public object Val, Default; public bool Out; public Arg Arg; }

sealed partial class Session
{
    readonly TcpClient client; readonly NetworkStream net;
    int packetSize = 4096;
    SqliteConnection con; sqlite3 db; bool inTx; long txId; string catalog = "";

    public Session(TcpClient c) { client = c; net = c.GetStream(); }

    public void Run()
    {
        try
        {
            while (Read(out var type, out var status) is { } msg) Handle(type, status, msg);
        }
        catch (IOException) { }
        catch (Exception e) { Console.Error.WriteLine(e); }
        finally
        {
            try { if (db != null && raw.sqlite3_get_autocommit(db) == 0) raw.sqlite3_exec(db, "ROLLBACK"); } catch { }
            con?.Dispose(); client.Dispose();
        }
    }

    byte[] Read(out byte type, out byte status)
    {
        var ms = new MemoryStream(); type = status = 0;
        for (bool first = true; ; first = false)
        {
            var h = new byte[8];
            if (!Fill(h)) return null;
            var body = new byte[(h[2] << 8 | h[3]) - 8];
            if (!Fill(body)) return null;
            if (first) { type = h[0]; status = h[1]; }
            ms.Write(body);
            if ((h[1] & 1) != 0) return ms.ToArray();
        }
    }
    bool Fill(byte[] b)
    {
        for (int o = 0, n; o < b.Length; o += n) if ((n = net.Read(b, o, b.Length - o)) <= 0) return false;
        return true;
    }
    void Send(byte[] p)
    {
        int o = 0, max = packetSize - 8; byte id = 1;
        do
        {
            int n = Math.Min(max, p.Length - o);
            var pk = new byte[n + 8];
            pk[0] = 4; pk[1] = (byte)(o + n >= p.Length ? 1 : 0); pk[2] = (byte)((n + 8) >> 8); pk[3] = (byte)(n + 8); pk[6] = id++;
            Buffer.BlockCopy(p, o, pk, 8, n);
            net.Write(pk); o += n;
        } while (o < p.Length);
    }

    void Handle(byte type, byte status, byte[] msg)
    {
        var w = new W();
        if (type == 0x12) { Send(PreLogin()); return; }
        if (type == 0x10) { Login(msg, w); Send(w.ToArray()); return; }
        // An attention only gets its acknowledgement. Each request is handled to the end before
        // the next packet is read, so nothing is cancelled, unlike SQL Server, which stops the
        // running request.
        if (type == 6) { w.Done(0xFD, 0x20, 0, 0); Send(w.ToArray()); return; }
        // RESETCONNECTION (0x08) ends the session's transaction; RESETCONNECTIONSKIPTRAN (0x10) keeps it.
        if ((status & 0x18) != 0)
        {
            if ((status & 0x08) != 0 && inTx) { Rollback(); inTx = false; }
            w.EnvB(18, Array.Empty<byte>(), Array.Empty<byte>());
        }
        var r = new R(msg);
        r.SkipHeaders();
        try
        {
            if (db == null) throw new SqlErr(4060, "Not logged in.");
            // Only SQL batch, RPC and transaction-manager requests are handled. Others, such as
            // bulk load, get error 50000, whereas SQL Server accepts them.
            if (type == 1) Batch(w, r.Rest());
            else if (type == 3) Rpc(w, r);
            else if (type == 14) Tm(w, r);
            else throw new SqlErr(50000, $"Request type {type} is not supported by the stand-in.");
        }
        catch (Exception e)
        {
            w.Error(e is SqlErr s ? s.Number : 50000, e.Message, "");
            w.Done(type == 3 ? 0xFE : 0xFD, 2, 0, 0);
        }
        Send(w.ToArray());
    }

    static byte[] PreLogin()
    {
        var w = new W();
        int o = 21;
        foreach (var (opt, len) in new[] { (0, 6), (1, 1), (2, 1), (4, 1) })
        { w.B(opt); w.B(o >> 8); w.B(o); w.B(0); w.B(len); o += len; }
        w.B(0xFF);
        w.Raw(new byte[] { 12, 0, 0x07, 0xD0, 0, 0 }); w.B(2); w.B(0); w.B(0); // version, ENCRYPT_NOT_SUP, instance ok, no MARS
        return w.ToArray();
    }

    void Login(byte[] m, W w)
    {
        string Field(int at) => System.Text.Encoding.Unicode.GetString(m, BitConverter.ToUInt16(m, at), BitConverter.ToUInt16(m, at + 2) * 2);
        int size = BitConverter.ToInt32(m, 8);
        // Login reads only the database name; the user name and password are never checked, while
        // SQL Server rejects a wrong login.
        catalog = Field(68);
        if (catalog == "") catalog = "master";
        try { Open(); }
        catch (Exception e) { w.Error(4060, $"Cannot open database \"{catalog}\" requested by the login. {e.Message}", ""); w.Done(0xFD, 2, 0, 0); return; }
        w.EnvS(1, catalog, "master");
        w.EnvB(7, W.Collation, Array.Empty<byte>());
        w.EnvS(2, "us_english", "");
        w.LoginAck();
        packetSize = size < 512 ? 4096 : Math.Min(size, 32767);
        w.EnvS(4, packetSize.ToString(), "4096");
        w.Done(0xFD, 0, 0, 0);
    }

    /// <summary>Opens &lt;data&gt;/&lt;catalog&gt;.db, creating it from Data/schema-X.sql and seed-X.sql (X = catalog without "Bz", lower case).</summary>
    void Open()
    {
        string file;
        lock (Engine.CreateLock)
        {
            // Catalog names are case-insensitive, as on SQL Server.
            file = Directory.GetFiles(Engine.DataDir, "*.db").FirstOrDefault(f => Path.GetFileNameWithoutExtension(f).Equals(catalog, StringComparison.OrdinalIgnoreCase))
                ?? Path.Combine(Engine.DataDir, catalog + ".db");
            // A database that does not exist is created here, empty when no schema or seed file
            // matches. SQL Server instead fails the login with error 4060.
            if (!File.Exists(file))
            {
                var tmp = file + ".new";
                File.Delete(tmp);
                var key = catalog.ToLowerInvariant();
                if (key.StartsWith("bz")) key = key[2..];
                using (var c = new SqliteConnection($"Data Source={tmp};Pooling=False"))
                {
                    c.Open();
                    raw.sqlite3_exec(c.Handle, "PRAGMA journal_mode=WAL");
                    foreach (var part in new[] { "schema", "seed" })
                    {
                        var f = Path.Combine(Engine.Home, "Data", $"{part}-{key}.sql");
                        if (File.Exists(f) && raw.sqlite3_exec(c.Handle, File.ReadAllText(f), null, null, out var err) != 0)
                            throw new SqlErr(50000, $"{Path.GetFileName(f)}: {err}");
                    }
                }
                File.Move(tmp, file);
            }
        }
        con = new SqliteConnection($"Data Source={file};Pooling=False");
        con.Open();
        db = con.Handle;
        raw.sqlite3_busy_timeout(db, 20000);
        con.CreateFunction("getdate", () => DateTime.Now.ToString(TT.DateFmt, System.Globalization.CultureInfo.InvariantCulture));
    }

    SqlErr LastErr() => new(50000, raw.sqlite3_errmsg(db).utf8_to_string());
    void Exec1(string sql) { if (raw.sqlite3_exec(db, sql) != 0) throw LastErr(); }
    void Rollback() { if (raw.sqlite3_get_autocommit(db) == 0) raw.sqlite3_exec(db, "ROLLBACK"); }

    // ---- SQL batches ----

    const string Val = @"N?'(?:[^']|'')*'|[-+]?\d+(?:\.\d+)?|NULL|DEFAULT";
    static readonly Regex ProcRx = new(@"^\s*(exec(?:ute)?\s+)?(?:\[?dbo\]?\.)?\[?(\w+)\]?(?:\s+(@\w+\s*=\s*(?:" + Val + @")(?:\s*,\s*@\w+\s*=\s*(?:" + Val + @"))*))?\s*,?\s*;?\s*$",
        RegexOptions.IgnoreCase | RegexOptions.Singleline);
    static readonly Regex ArgRx = new(@"(@\w+)\s*=\s*(" + Val + ")", RegexOptions.IgnoreCase | RegexOptions.Singleline);

    void Batch(W w, string sql)
    {
        var m = ProcRx.Match(sql);
        if (m.Success && (m.Groups[1].Success || m.Groups[3].Success || FindProc(m.Groups[2].Value) != null))
        {
            var args = ArgRx.Matches(m.Groups[3].Value).Select(a => new Arg { Name = a.Groups[1].Value, Val = Literal(a.Groups[2].Value), Def = a.Groups[2].Value.Equals("DEFAULT", StringComparison.OrdinalIgnoreCase) }).ToList();
            RunProc(w, m.Groups[2].Value, args, false);
        }
        else Exec(w, TSqlRewriter.Rewrite(sql), null, 0xFD);
        w.Done(0xFD, 0, 0, 0);
    }

    /// <summary>A literal: NULL, DEFAULT (null), getdate(), a number, or a '...' string with '' escapes.</summary>
    static object Literal(string v)
    {
        v = v.Trim();
        if (v.Equals("NULL", StringComparison.OrdinalIgnoreCase) || v.Equals("DEFAULT", StringComparison.OrdinalIgnoreCase)) return null;
        if (v.Equals("getdate()", StringComparison.OrdinalIgnoreCase)) return DateTime.Now;
        if (v.StartsWith("N'", StringComparison.OrdinalIgnoreCase)) v = v[1..];
        if (v.StartsWith('\'')) return v[1..^1].Replace("''", "'");
        if (long.TryParse(v, out var l)) return l;
        return decimal.TryParse(v, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, out var d) ? d : v;
    }

    // ---- RPC: sp_executesql and procedures ----

    void Rpc(W w, R r)
    {
        while (!r.End)
        {
            int nl = r.U16();
            string name = nl == 0xFFFF ? (r.U16() == 10 ? "sp_executesql" : throw new SqlErr(2812, "Only sp_executesql is supported by id.")) : r.Str(nl);
            r.U16();
            var args = new List<Arg>();
            while (!r.End && r.Peek() is not (0xFF or 0x80 or 0xFE)) args.Add(r.Param(args.Count));
            name = Regex.Replace(name.Trim(), @"^(\[?dbo\]?\.)|\[|\]", "", RegexOptions.IgnoreCase).Trim();
            if (name.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase)) ExecuteSql(w, args);
            else RunProc(w, name, args, true);
            if (!r.End) r.U8();
        }
    }

    void ExecuteSql(W w, List<Arg> args)
    {
        var ps = new Dictionary<string, Par>(StringComparer.OrdinalIgnoreCase);
        int first = 1;
        if (args.Count > 1 && (args[1].Name == "" || args[1].Name.Equals("@params", StringComparison.OrdinalIgnoreCase)))
        {
            foreach (var p in Decl(args[1].Val as string ?? "")) ps[p.Name] = p;
            first = 2;
        }
        foreach (var a in args.Skip(first))
        {
            if (!ps.TryGetValue(a.Name, out var p)) ps[a.Name] = p = new Par { Name = a.Name, Type = a.Type };
            p.Arg = a;
            p.Val = a.Def ? p.Type.Conv(p.Default) : p.Type.Conv(a.Val);
        }
        Exec(w, TSqlRewriter.Rewrite(args.Count > 0 ? args[0].Val as string ?? "" : ""), ps, 0xFF);
        w.U32Token(0x79, 0);
        foreach (var p in ps.Values.Where(p => p.Arg != null && p.Arg.Out)) w.ReturnValue(p.Arg.Ord, p.Arg.Name, p.Arg.Type, p.Arg.Type.Conv(p.Val));
        w.Done(0xFE, 0, 0xE0, 0);
    }

    static readonly Regex DeclRx = new(@"^\s*(@\w+)\s+(?:as\s+)?(\w+(?:\s*\([^)]*\))?)\s*(?:=\s*(" + Val + @"|[^\s,]+))?\s*(out(?:put)?)?\s*$", RegexOptions.IgnoreCase | RegexOptions.Singleline);

    /// <summary>Parses "@a int = 0, @b nvarchar(50) = '' OUTPUT, ..." (commas inside quotes or parentheses do not split).</summary>
    static List<Par> Decl(string s)
    {
        var list = new List<Par>();
        var parts = new List<string>();
        int depth = 0, start = 0; bool q = false;
        for (int i = 0; i <= s.Length; i++)
        {
            char c = i < s.Length ? s[i] : ',';
            if (c == '\'') q = !q;
            else if (!q && c == '(') depth++;
            else if (!q && c == ')') depth--;
            else if (!q && depth == 0 && c == ',') { parts.Add(s[start..i]); start = i + 1; }
        }
        foreach (var part in parts.Where(x => x.Trim() != ""))
        {
            var m = DeclRx.Match(part);
            if (!m.Success) throw new SqlErr(102, $"Incorrect parameter declaration '{part.Trim()}'.");
            var t = TT.FromDecl(m.Groups[2].Value) ?? throw new SqlErr(2715, $"Type '{m.Groups[2].Value}' of {m.Groups[1].Value} is not supported.");
            var def = m.Groups[3].Success ? Literal(m.Groups[3].Value) : null;
            list.Add(new Par { Name = m.Groups[1].Value, Type = t, Default = def, Out = m.Groups[4].Success });
        }
        return list;
    }

    /// <summary>Procedures/&lt;catalog&gt;/&lt;name&gt;.sql when the session's catalog has its own version, else Procedures/&lt;name&gt;.sql.</summary>
    string FindProc(string name)
    {
        var dir = Path.Combine(Engine.Home, "Procedures");
        name = name.Trim();
        string In(string d) => Directory.Exists(d) ? Directory.GetFiles(d, "*.sql").FirstOrDefault(f => Path.GetFileNameWithoutExtension(f).Equals(name, StringComparison.OrdinalIgnoreCase)) : null;
        var own = Directory.Exists(dir) ? Directory.GetDirectories(dir).FirstOrDefault(d => Path.GetFileName(d).Equals(catalog, StringComparison.OrdinalIgnoreCase)) : null;
        return (own == null ? null : In(own)) ?? In(dir);
    }

    /// <summary>Runs Procedures/&lt;name&gt;.sql (CONVENTIONS.md): declared parameters with defaults, '@' columns assign, OUTPUT values returned.</summary>
    void RunProc(W w, string name, List<Arg> args, bool rpc)
    {
        // Procedures are read from .sql files on each call rather than from the database's
        // catalog.
        var file = FindProc(name) ?? throw new SqlErr(2812, $"Could not find stored procedure '{name.Trim()}'.");
        var body = File.ReadAllText(file);
        var decl = Decl(string.Join(",", body.Split('\n').Select(l => l.Trim()).Where(l => l.StartsWith("-- params:", StringComparison.OrdinalIgnoreCase)).Select(l => l[10..])));
        var ps = decl.ToDictionary(p => p.Name, StringComparer.OrdinalIgnoreCase);
        var set = new HashSet<Par>();
        for (int i = 0; i < args.Count; i++)
        {
            var a = args[i];
            var p = a.Name == "" ? (i < decl.Count ? decl[i] : null) : ps.GetValueOrDefault(a.Name);
            if (p == null) throw new SqlErr(8145, $"{(a.Name == "" ? "Parameter " + (i + 1) : a.Name)} is not a parameter for procedure {name.Trim()}.");
            p.Arg = a;
            // An OUTPUT argument sent as NULL leaves the parameter at its declared default,
            // whereas SQL Server sets it to NULL.
            if (!a.Def && !(a.Out && a.Val == null)) { p.Val = p.Type.Conv(a.Val); set.Add(p); }
        }
        foreach (var p in decl.Where(p => !set.Contains(p))) p.Val = p.Type.Conv(p.Default);
        bool own = raw.sqlite3_get_autocommit(db) != 0;
        // A procedure that writes takes the write lock at once; one that only reads does not block other sessions.
        bool writes = Regex.IsMatch(body, @"\b(insert|update|delete|replace)\b", RegexOptions.IgnoreCase);
        // The whole procedure runs in one transaction or savepoint and is undone on any error. SQL
        // Server, outside a transaction, keeps the statements that finished before the error.
        Exec1(!own ? "SAVEPOINT standin_proc" : writes ? "BEGIN IMMEDIATE" : "BEGIN");
        try
        {
            Exec(w, body, ps, 0xFF);
            Exec1(own ? "COMMIT" : "RELEASE standin_proc");
        }
        catch
        {
            if (own) Rollback(); else raw.sqlite3_exec(db, "ROLLBACK TO standin_proc; RELEASE standin_proc");
            throw;
        }
        w.U32Token(0x79, 0);
        if (!rpc) return;
        foreach (var p in decl.Where(p => p.Arg != null && p.Arg.Out))
            w.ReturnValue(p.Arg.Ord, p.Arg.Name, p.Arg.Type, p.Arg.Type.Conv(p.Val ?? p.Type.Conv(p.Default)));
        w.Done(0xFE, 0, 0xE0, 0);
    }

    // ---- Transaction Manager requests ----

    void Tm(W w, R r)
    {
        int t = r.U16();
        if (t == 5) Begin(w);
        else if (t is 7 or 8)
        {
            string name = r.BStr();
            bool again = !r.End && r.U8() != 0;
            if (t == 8 && name != "") Exec1($"ROLLBACK TO \"{name.Replace("\"", "")}\"");
            else
            {
                if (t == 7 && raw.sqlite3_get_autocommit(db) == 0) Exec1("COMMIT"); else Rollback();
                if (inTx) w.EnvB(t == 7 ? 9 : 10, Array.Empty<byte>(), BitConverter.GetBytes(txId));
                inTx = false;
                if (again) Begin(w);
            }
        }
        else if (t == 9) Exec1($"SAVEPOINT \"{r.BStr().Replace("\"", "")}\"");
        else throw new SqlErr(50000, $"Transaction request {t} is not supported by the stand-in.");
        w.Done(0xFD, 0, 0, 0);
    }
    void Begin(W w)
    {
        // BEGIN IMMEDIATE takes SQLite's database-wide write lock. Other sessions' writes
        // therefore wait up to the 20-second busy timeout and then fail, whereas SQL Server locks
        // only the rows it touches.
        if (!inTx) { Rollback(); Exec1("BEGIN IMMEDIATE"); inTx = true; txId = Interlocked.Increment(ref Engine.TxSeq); }
        w.EnvB(8, BitConverter.GetBytes(txId), Array.Empty<byte>());
    }
}
