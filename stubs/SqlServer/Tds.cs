// Stand-in for Microsoft SQL Server: not the real product. TDS wire format: token writer, request reader, data types.
using System.Globalization;
using System.Numerics;
using System.Text;
namespace SqlServerStandIn;

sealed class SqlErr : Exception
{
    public readonly int Number;
    public SqlErr(int number, string msg) : base(msg) { Number = number; }
}

/// <summary>A TDS data type as sent to the client: INTN, BITN, FLTN, MONEYN, DATETIMN, DECIMALN, NVARCHAR, BIGVARBINARY (Len 0xFFFF = max).</summary>
sealed class TT
{
    public byte T; public int Len; public byte Prec, Scale;
    public static TT Int(int n) => new() { T = 0x26, Len = n };
    public static readonly TT Bit = new() { T = 0x68, Len = 1 }, Flt = new() { T = 0x6D, Len = 8 },
        Money = new() { T = 0x6E, Len = 8 }, Date = new() { T = 0x6F, Len = 8 }, Bin = new() { T = 0xA5, Len = 0xFFFF };
    public static TT Str(int bytes) => new() { T = 0xE7, Len = bytes };
    public static TT Dec(int p, int s) => new() { T = 0x6A, Prec = (byte)p, Scale = (byte)s, Len = p <= 9 ? 5 : p <= 19 ? 9 : p <= 28 ? 13 : 17 };

    /// <summary>Maps a declared SQL Server type ("int", "nvarchar(50)", "decimal(18,4)", ...) to its TDS type; null when unknown.</summary>
    public static TT FromDecl(string d)
    {
        if (string.IsNullOrWhiteSpace(d)) return null;
        d = d.Trim().ToLowerInvariant();
        int i = d.IndexOf('(');
        string b = (i < 0 ? d : d[..i]).Trim(), a = i < 0 ? "" : d[(i + 1)..].TrimEnd(')', ' ');
        var n = a.Split(',').Select(x => int.TryParse(x.Trim(), out var v) ? v : -1).ToArray();
        switch (b)
        {
            case "int": case "integer": return Int(4);
            case "bigint": return Int(8);
            case "smallint": return Int(2);
            case "tinyint": return Int(1);
            case "bit": case "boolean": return Bit;
            case "money": case "smallmoney": return Money;
            case "decimal": case "numeric": return Dec(n[0] > 0 ? n[0] : 18, n.Length > 1 && n[1] >= 0 ? n[1] : 0);
            case "float": case "real": case "double": return Flt;
            // date and datetime2 columns are described to the client as datetime, with datetime's
            // 1/300-second steps, and uniqueidentifier is described as nvarchar text. SQL Server
            // sends each of these as its own TDS type.
            case "datetime": case "smalldatetime": case "date": case "datetime2": return Date;
            case "nvarchar": case "varchar": case "nchar": case "char": case "sysname": case "uniqueidentifier":
                return Str(n[0] > 0 && n[0] <= 4000 ? n[0] * 2 : a == "" && b != "nvarchar" && b != "varchar" ? 8000 : 0xFFFF);
            case "text": case "ntext": case "xml": return Str(0xFFFF);
            case "image": case "varbinary": case "binary": case "blob": case "timestamp": return Bin;
        }
        return null;
    }

    /// <summary>The type to send back for a parameter the client sent with the given TYPE_INFO.</summary>
    public static TT FromWire(byte t, int len, byte p, byte s) => t switch
    {
        0x30 => Int(1), 0x34 => Int(2), 0x38 => Int(4), 0x7F => Int(8), 0x26 => Int(len),
        0x32 or 0x68 => Bit, 0x3B or 0x3E or 0x6D => Flt, 0x3C or 0x7A or 0x6E => Money,
        0x6A or 0x6C => Dec(p, s),
        0xE7 or 0xEF => Str(len), 0xA7 or 0xAF => Str(len == 0xFFFF ? len : Math.Min(len * 2, 8000)), 0x23 or 0x63 => Str(0xFFFF),
        0xA5 or 0xAD => new TT { T = 0xA5, Len = len }, 0x22 => Bin, 0x24 => Str(72),
        _ => Date,
    };

    public const string DateFmt = "yyyy-MM-dd HH:mm:ss.fff";
    static readonly string[] DateFmts = { DateFmt, "yyyy-MM-dd HH:mm:ss", "yyyy-MM-dd HH:mm:ss.FFFFFFF", "yyyy-MM-dd", "yyyy-MM-ddTHH:mm:ss.FFFFFFF", "yyyy-MM-dd HH:mm", "yyyyMMdd" };
    static readonly CultureInfo Inv = CultureInfo.InvariantCulture;
    static SqlErr ConvErr(object v, string to) => new(245, $"Conversion failed when converting the value '{v}' to data type {to}.");

    /// <summary>Converts a value (from SQLite, the client or a literal) to this type's .NET form: long, bool, double, decimal, DateTime, string or byte[].</summary>
    public object Conv(object v)
    {
        if (v == null || v is DBNull) return null;
        switch (T)
        {
            case 0x26: return ToLong(v, "int");
            case 0x68: return v is string s && bool.TryParse(s, out var bb) ? bb : ToLong(v, "bit") != 0;
            case 0x6D: return v is double d ? d : (double)ToDec(v, "float");
            case 0x6E: case 0x6A: return ToDec(v, "decimal");
            case 0x6F: return ToDate(v);
            case 0xE7:
                var str = v switch
                {
                    string x => x, double x => x.ToString("R", Inv), decimal x => x.ToString(Inv), DateTime x => x.ToString(DateFmt, Inv),
                    bool x => x ? "1" : "0", byte[] x => "0x" + Convert.ToHexString(x), _ => Convert.ToString(v, Inv)
                };
                return Len != 0xFFFF && str.Length * 2 > Len ? str[..(Len / 2)] : str;
            default: return v is byte[] b ? b : v is string t ? Encoding.Unicode.GetBytes(t) : throw ConvErr(v, "varbinary");
        }
    }
    static long ToLong(object v, string to)
    {
        switch (v)
        {
            case long l: return l;
            case bool b: return b ? 1 : 0;
            case double d: return (long)Math.Truncate(d);
            case decimal m: return (long)decimal.Truncate(m);
            case string s:
                s = s.Trim();
                if (s == "") return 0;
                if (long.TryParse(s, NumberStyles.Integer, Inv, out var r)) return r;
                // Text with a fraction such as '1.5' is truncated to 1 here. SQL Server fails when
                // it converts such text to an integer type.
                if (decimal.TryParse(s, NumberStyles.Float, Inv, out var dm)) return (long)decimal.Truncate(dm);
                throw ConvErr(v, to);
            case DateTime or byte[]: throw ConvErr(v, to);
            default: return Convert.ToInt64(v, Inv);
        }
    }
    static decimal ToDec(object v, string to)
    {
        switch (v)
        {
            case decimal m: return m;
            case long l: return l;
            case bool b: return b ? 1 : 0;
            case double d: return double.IsFinite(d) && Math.Abs(d) < 7.9e28 ? (decimal)d : throw ConvErr(v, to);
            case string s:
                if (s.Trim() == "") return 0;
                return decimal.TryParse(s, NumberStyles.Float, Inv, out var r) ? r : throw ConvErr(v, to);
            case DateTime or byte[]: throw ConvErr(v, to);
            default: return Convert.ToDecimal(v, Inv);
        }
    }
    public static DateTime ToDate(object v)
    {
        switch (v)
        {
            case DateTime d: return d;
            case long or double or decimal: return new DateTime(1900, 1, 1).AddDays(Convert.ToDouble(v, Inv));
            case string s:
                s = s.Trim();
                if (s == "") return new DateTime(1900, 1, 1);
                if (DateTime.TryParseExact(s, DateFmts, Inv, DateTimeStyles.None, out var r) || DateTime.TryParse(s, Inv, DateTimeStyles.None, out r)
                    || DateTime.TryParse(s, out r)) return r;
                break;
        }
        throw new SqlErr(241, $"Conversion failed when converting date and/or time from character string '{v}'.");
    }
    public static bool IsDateText(string s) => s.Length >= 19 && s.Length <= 23 && s[4] == '-' && s[7] == '-' && s[10] == ' ' && s[13] == ':' && s[16] == ':'
        && DateTime.TryParseExact(s, DateFmts, Inv, DateTimeStyles.None, out _);
}

/// <summary>Builds a server response: a token stream.</summary>
sealed class W
{
    /// <summary>
    /// Every text column and value is described with this one fixed collation, whatever collation
    /// the column would have on SQL Server.
    /// </summary>
    public static readonly byte[] Collation = { 0x09, 0x04, 0xD0, 0x00, 0x34 };
    readonly MemoryStream m = new();
    public byte[] ToArray() => m.ToArray();
    public void B(int v) => m.WriteByte((byte)v);
    public void U16(int v) { B(v); B(v >> 8); }
    public void U32(long v) { U16((int)(v & 0xFFFF)); U16((int)((v >> 16) & 0xFFFF)); }
    public void I64(long v) { U32(v & 0xFFFFFFFF); U32(v >> 32); }
    public void Raw(byte[] b) => m.Write(b);
    public void BStr(string s) { s ??= ""; if (s.Length > 255) s = s[..255]; B(s.Length); Raw(Encoding.Unicode.GetBytes(s)); }
    public void U32Token(int tok, long v) { B(tok); U32(v); }
    public void Done(int tok, int status, int cmd, long count) { B(tok); U16(status); U16(cmd); I64(count); }
    public void EnvS(int type, string nv, string ov) => Env(type, w => { w.BStr(nv); w.BStr(ov); });
    public void EnvB(int type, byte[] nv, byte[] ov) => Env(type, w => { w.B(nv.Length); w.Raw(nv); w.B(ov.Length); w.Raw(ov); });
    void Env(int type, Action<W> body) { var w = new W(); w.B(type); body(w); var b = w.ToArray(); B(0xE3); U16(b.Length); Raw(b); }
    public void Error(int number, string msg, string proc)
    {
        var w = new W();
        // The state (1), severity (16) and line number (1) are fixed, and the server name is a
        // constant. SQL Server sends the values of the actual error.
        w.U32(number); w.B(1); w.B(16); w.U16(msg.Length); w.Raw(Encoding.Unicode.GetBytes(msg)); w.BStr("standin"); w.BStr(proc); w.U32(1);
        var b = w.ToArray(); B(0xAA); U16(b.Length); Raw(b);
    }
    public void LoginAck()
    {
        const string name = "SQL Server stand-in";
        // The program name and version bytes are fixed. SQL Server reports its own name and build
        // here.
        B(0xAD); U16(10 + name.Length * 2); B(1); Raw(new byte[] { 0x74, 0, 0, 4 }); BStr(name); Raw(new byte[] { 12, 0, 0x07, 0xD0 });
    }
    public void ColMeta(string[] names, TT[] types)
    {
        B(0x81); U16(names.Length);
        for (int i = 0; i < names.Length; i++) { U32(0); U16(9); Info(types[i]); BStr(names[i]); }
    }
    public void ReturnValue(int ord, string name, TT t, object v) { B(0xAC); U16(ord); BStr(name); B(1); U32(0); U16(1); Info(t); Val(t, v); }
    public void Info(TT t)
    {
        B(t.T);
        if (t.T == 0x6A) { B(t.Len); B(t.Prec); B(t.Scale); }
        else if (t.T == 0xE7) { U16(t.Len); Raw(Collation); }
        else if (t.T == 0xA5) U16(t.Len);
        else B(t.Len);
    }
    /// <summary>Writes a value already converted by TT.Conv.</summary>
    public void Val(TT t, object v)
    {
        if (t.T is 0xE7 or 0xA5)
        {
            byte[] d = v == null ? null : v is string s ? Encoding.Unicode.GetBytes(s) : (byte[])v;
            if (t.Len != 0xFFFF) { if (d == null) U16(0xFFFF); else { U16(d.Length); Raw(d); } return; }
            if (d == null) { I64(-1); return; }
            I64(d.Length);
            if (d.Length > 0) { U32(d.Length); Raw(d); }
            U32(0);
            return;
        }
        if (v == null) { B(0); return; }
        B(t.Len);
        switch (t.T)
        {
            case 0x26: long x = (long)v; for (int i = 0; i < t.Len; i++) B((int)(x >> (8 * i))); break;
            case 0x68: B((bool)v ? 1 : 0); break;
            case 0x6D: Raw(BitConverter.GetBytes((double)v)); break;
            case 0x6E: long mv = (long)decimal.Round((decimal)v * 10000m); U32((mv >> 32) & 0xFFFFFFFF); U32(mv & 0xFFFFFFFF); break;
            case 0x6F:
                var dt = (DateTime)v;
                int days = (dt.Date - new DateTime(1900, 1, 1)).Days;
                long tk = (long)Math.Round(dt.TimeOfDay.TotalMilliseconds * 0.3);
                if (tk >= 25920000) { days++; tk = 0; }
                U32(days & 0xFFFFFFFF); U32(tk);
                break;
            case 0x6A:
                var bi = new BigInteger(decimal.Round((decimal)v * (decimal)Math.Pow(10, t.Scale)));
                B(bi.Sign >= 0 ? 1 : 0);
                var mag = BigInteger.Abs(bi).ToByteArray();
                for (int i = 0; i < t.Len - 1; i++) B(i < mag.Length ? mag[i] : 0);
                break;
        }
    }
}

/// <summary>Reads a client request.</summary>
sealed class R
{
    readonly byte[] b; public int Pos;
    public R(byte[] data) { b = data; }
    public bool End => Pos >= b.Length;
    public int Peek() => b[Pos];
    public int U8() => b[Pos++];
    public int U16() { int v = BitConverter.ToUInt16(b, Pos); Pos += 2; return v; }
    public long U32() { long v = BitConverter.ToUInt32(b, Pos); Pos += 4; return v; }
    public byte[] Bytes(long n) { var r = b.AsSpan(Pos, (int)n).ToArray(); Pos += (int)n; return r; }
    public string Str(int chars) => Encoding.Unicode.GetString(Bytes(chars * 2));
    public string BStr() => Str(U8());
    public string Rest() => Str((b.Length - Pos) / 2);
    public void SkipHeaders() { if (b.Length >= 4) Pos += (int)BitConverter.ToUInt32(b, 0); }

    /// <summary>Reads one RPC parameter: name, status flags, TYPE_INFO and value.</summary>
    public Arg Param(int ord)
    {
        var a = new Arg { Ord = ord, Name = BStr() };
        int st = U8(); a.Out = (st & 1) != 0; a.Def = (st & 2) != 0;
        byte t = (byte)U8(); int len = 0; byte p = 0, s = 0;
        switch (t)
        {
            case 0x30: case 0x32: len = 1; break;
            case 0x34: len = 2; break;
            case 0x38: case 0x3B: case 0x7A: case 0x3A: len = 4; break;
            case 0x7F: case 0x3E: case 0x3C: case 0x3D: len = 8; break;
            case 0x1F: case 0x28: break;
            case 0x26: case 0x68: case 0x6D: case 0x6E: case 0x6F: case 0x24: len = U8(); break;
            case 0x6A: case 0x6C: len = U8(); p = (byte)U8(); s = (byte)U8(); break;
            case 0x29: case 0x2A: case 0x2B: s = (byte)U8(); break;
            // The five collation bytes are skipped, and varchar and text values are later decoded
            // as Latin-1 whatever collation the client sent. SQL Server reads them with that
            // collation's code page.
            case 0xA7: case 0xAF: case 0xE7: case 0xEF: len = U16(); Pos += 5; break;
            case 0xA5: case 0xAD: len = U16(); break;
            case 0x23: case 0x63: len = (int)U32(); Pos += 5; break;
            case 0x22: len = (int)U32(); break;
            default: throw new SqlErr(8016, $"Parameter {a.Name}: TDS type 0x{t:X2} is not supported by the stand-in.");
        }
        // FromWire maps time, datetime2, datetimeoffset and any type it does not list to datetime,
        // and a GUID to nvarchar. An output parameter of those types therefore comes back with a
        // different type than SQL Server would give it.
        a.Type = TT.FromWire(t, len, p, s);
        byte[] d;
        if (t is 0x30 or 0x32 or 0x34 or 0x38 or 0x3B or 0x7A or 0x3A or 0x7F or 0x3E or 0x3C or 0x3D or 0x1F) d = Bytes(len);
        else if (t is 0xA7 or 0xAF or 0xE7 or 0xEF or 0xA5 or 0xAD)
        {
            if (len == 0xFFFF)
            {
                long total = BitConverter.ToInt64(b, Pos); Pos += 8;
                if (total == -1) d = null;
                else { var ms = new MemoryStream(); for (long n; (n = U32()) != 0;) ms.Write(Bytes(n)); d = ms.ToArray(); }
            }
            else { int n = U16(); d = n == 0xFFFF ? null : Bytes(n); }
        }
        else if (t is 0x23 or 0x63 or 0x22) { long n = U32(); d = n == 0xFFFFFFFF ? null : Bytes(n); }
        else { int n = U8(); d = n == 0 ? null : Bytes(n); }
        if (d == null || t == 0x1F) return a;
        int l = d.Length;
        a.Val = t switch
        {
            0x30 or 0x34 or 0x38 or 0x7F or 0x26 => l == 1 ? d[0] : l == 2 ? BitConverter.ToInt16(d) : l == 4 ? BitConverter.ToInt32(d) : BitConverter.ToInt64(d),
            0x32 or 0x68 => d[0] != 0,
            0x3B or 0x3E or 0x6D => l == 4 ? BitConverter.ToSingle(d) : BitConverter.ToDouble(d),
            0x3C or 0x7A or 0x6E => l == 4 ? BitConverter.ToInt32(d) / 10000m : ((long)BitConverter.ToInt32(d, 0) << 32 | BitConverter.ToUInt32(d, 4)) / 10000m,
            0x3D or 0x3A or 0x6F => l == 4 ? new DateTime(1900, 1, 1).AddDays(BitConverter.ToUInt16(d, 0)).AddMinutes(BitConverter.ToUInt16(d, 2))
                : new DateTime(1900, 1, 1).AddDays(BitConverter.ToInt32(d, 0)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(d, 4) * 10 / 3.0)),
            0x6A or 0x6C => (decimal)new BigInteger(d.AsSpan(1), true) / (decimal)Math.Pow(10, s) * (d[0] == 0 ? -1 : 1),
            0x28 => new DateTime(1, 1, 1).AddDays(d[0] | d[1] << 8 | d[2] << 16),
            0x29 or 0x2A or 0x2B => Date2(d, t, s),
            0x24 => new Guid(d).ToString(),
            0xA7 or 0xAF or 0x23 => Encoding.Latin1.GetString(d),
            0xE7 or 0xEF or 0x63 => Encoding.Unicode.GetString(d),
            _ => d,
        };
        return a;
    }
    static DateTime Date2(byte[] d, byte t, byte s)
    {
        int tl = s <= 2 ? 3 : s <= 4 ? 4 : 5;
        long ticks = 0;
        for (int i = tl - 1; i >= 0; i--) ticks = ticks << 8 | d[i];
        var time = TimeSpan.FromTicks(ticks * (long)Math.Pow(10, 7 - s));
        // For datetimeoffset (0x2B) the two offset bytes after the date are never read. The result
        // is the UTC time carried on the wire, without its offset, while SQL Server keeps the
        // offset.
        return t == 0x29 ? new DateTime(1900, 1, 1) + time : new DateTime(1, 1, 1).AddDays(d[tl] | d[tl + 1] << 8 | d[tl + 2] << 16) + time;
    }
}

/// <summary>A parameter sent by the client (RPC) or written in an EXEC batch.</summary>
sealed class Arg { public string Name = ""; public bool Out, Def; public object Val; public TT Type; public int Ord; }
