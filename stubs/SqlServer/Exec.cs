// Stand-in for Microsoft SQL Server: not the real product. Runs SQLite statements and turns their results into TDS tokens.
using System.Text.RegularExpressions;
using SQLitePCL;
namespace SqlServerStandIn;

sealed partial class Session
{
    /// <summary>Runs each statement of sql with the parameters bound by name. Statements whose columns are all named '@x'
    /// assign their first row to those parameters; other statements with columns are sent as result sets.</summary>
    void Exec(W w, string sql, Dictionary<string, Par> ps, int doneTok)
    {
        string tail = sql;
        while (!string.IsNullOrWhiteSpace(tail))
        {
            if (raw.sqlite3_prepare_v2(db, tail, out sqlite3_stmt st, out tail) != 0) { st?.Dispose(); throw LastErr(); }
            using (st)
            {
                if (st == null || st.IsInvalid) continue;
                int np = raw.sqlite3_bind_parameter_count(st);
                for (int i = 1; i <= np; i++)
                {
                    string pn = raw.sqlite3_bind_parameter_name(st, i).utf8_to_string() ?? "?";
                    Par p = null;
                    if (ps == null || pn.Length < 2 || !ps.TryGetValue("@" + pn[1..], out p)) throw new SqlErr(137, $"Must declare the scalar variable \"{pn}\".");
                    Bind(st, i, p.Val);
                }
                int nc = raw.sqlite3_column_count(st);
                var rows = new List<object[]>();
                for (int rc; (rc = raw.sqlite3_step(st)) != raw.SQLITE_DONE;)
                {
                    if (rc != raw.SQLITE_ROW) throw LastErr();
                    var row = new object[nc];
                    for (int c = 0; c < nc; c++)
                        row[c] = raw.sqlite3_column_type(st, c) switch
                        {
                            raw.SQLITE_INTEGER => raw.sqlite3_column_int64(st, c),
                            raw.SQLITE_FLOAT => raw.sqlite3_column_double(st, c),
                            raw.SQLITE_TEXT => raw.sqlite3_column_text(st, c).utf8_to_string(),
                            raw.SQLITE_BLOB => raw.sqlite3_column_blob(st, c).ToArray(),
                            _ => null,
                        };
                    rows.Add(row);
                }
                if (nc == 0)
                {
                    int cmd = FirstWord(raw.sqlite3_sql(st).utf8_to_string()) switch { "INSERT" or "REPLACE" => 0xC3, "DELETE" => 0xC4, "UPDATE" => 0xC5, _ => 0 };
                    w.Done(doneTok, cmd == 0 ? 1 : 0x11, cmd, cmd == 0 ? 0 : raw.sqlite3_changes(db));
                    continue;
                }
                var names = Enumerable.Range(0, nc).Select(c => raw.sqlite3_column_name(st, c).utf8_to_string() ?? "").ToArray();
                if (ps != null && names.All(n => n.StartsWith('@')))
                {
                    // Only the first row is assigned and later rows are ignored. SQL Server
                    // assigns once per row, so there a multi-row query leaves the last row's
                    // values in the variables.
                    if (rows.Count > 0)
                        for (int c = 0; c < nc; c++)
                        {
                            if (!ps.TryGetValue(names[c], out var p)) throw new SqlErr(137, $"Must declare the scalar variable \"{names[c]}\".");
                            p.Val = p.Type.Conv(rows[0][c]);
                        }
                    continue;
                }
                var types = new TT[nc];
                string text = null;
                for (int c = 0; c < nc; c++)
                {
                    types[c] = TT.FromDecl(raw.sqlite3_column_decltype(st, c).utf8_to_string())
                        ?? ExprType(text ??= raw.sqlite3_sql(st).utf8_to_string() ?? "", c, ps) ?? Infer(rows, c);
                    var conv = types[c].T == 0xE7 ? TT.Str(0xFFFF) : types[c];
                    foreach (var row in rows) row[c] = conv.Conv(row[c]);
                    int max = conv == types[c] || rows.Count == 0 ? 0 : rows.Max(r => (r[c] as string)?.Length * 2 ?? 0);
                    if (max > types[c].Len && types[c].Len != 0xFFFF) types[c] = TT.Str(max <= 8000 ? 8000 : 0xFFFF);
                }
                w.ColMeta(names, types);
                foreach (var row in rows)
                {
                    w.B(0xD1);
                    for (int c = 0; c < nc; c++) w.Val(types[c], row[c]);
                }
                w.Done(doneTok, 0x11, 0xC1, rows.Count);
            }
        }
    }

    /// <summary>Type of an expression column, from its values: int/bigint, float, datetime text, nvarchar or varbinary (int when all NULL).</summary>
    static TT Infer(List<object[]> rows, int c)
    {
        var vals = rows.Select(r => r[c]).Where(v => v != null).ToList();
        if (vals.Count == 0) return TT.Int(4);
        if (vals.Any(v => v is byte[])) return TT.Bin;
        if (vals.Any(v => v is string))
            return vals.All(v => v is string s && TT.IsDateText(s)) ? TT.Date : TT.Str(8000);
        if (vals.Any(v => v is double)) return TT.Flt;
        return TT.Int(vals.All(v => (long)v is >= int.MinValue and <= int.MaxValue) ? 4 : 8);
    }

    /// <summary>The type that the select list writes for column c: CAST(... AS type), a string or number literal, a parameter; else null.</summary>
    static TT ExprType(string sql, int c, Dictionary<string, Par> ps)
    {
        var items = new List<string>();
        int depth = 0, start = -1, i = 0;
        static bool IsW(char ch) => char.IsLetterOrDigit(ch) || ch == '_';
        for (; i < sql.Length; i++)
        {
            char ch = sql[i];
            if (ch is '\'' or '"' or '[' or '`') { i = sql.IndexOf(ch == '[' ? ']' : ch, i + 1); if (i < 0) break; }
            else if (ch == '-' && i + 1 < sql.Length && sql[i + 1] == '-') { i = sql.IndexOf('\n', i); if (i < 0) break; }
            else if (ch == '(') depth++;
            else if (ch == ')') depth--;
            else if (depth == 0 && ch == ';') break;
            else if (depth == 0 && start >= 0 && ch == ',') { items.Add(sql[start..i]); start = i + 1; }
            else if (depth == 0 && char.IsLetter(ch) && (i == 0 || !IsW(sql[i - 1])))
            {
                int j = i;
                while (j < sql.Length && IsW(sql[j])) j++;
                string w = sql[i..j].ToLowerInvariant();
                if (start == -1 && w == "select") start = j;
                else if (start >= 0 && w is "from" or "where" or "group" or "order" or "limit" or "union" or "having") break;
                i = j - 1;
            }
        }
        if (start >= 0) items.Add(sql[start..Math.Clamp(i, start, sql.Length)]);
        if (c >= items.Count) return null;
        string e = Regex.Replace(items[c].Trim(), @"^(distinct|all)\s+", "", RegexOptions.IgnoreCase);
        if (e.StartsWith('\'')) return TT.Str(8000);
        var m = Regex.Match(e, @"^[-+]?(\d+)(?:\.(\d*))?(?:\s|$)");
        // A literal with a fraction always gets precision 18, and one with ten or more digits
        // becomes bigint. SQL Server instead gives int to any value in int range and sizes other
        // numeric literals to their digits.
        if (m.Success) return m.Groups[2].Success ? TT.Dec(18, m.Groups[2].Length) : TT.Int(m.Groups[1].Length < 10 ? 4 : 8);
        m = Regex.Match(e, @"^(@\w+)(?:\s+(?:as\s+)?[\w""\[\]]+)?$", RegexOptions.IgnoreCase);
        if (m.Success && ps != null && ps.TryGetValue(m.Groups[1].Value, out var p)) return p.Type;
        m = Regex.Match(e, @"^cast\s*\((.*)\s+as\s+(\w+(?:\s*\([^)]*\))?)\s*\)", RegexOptions.IgnoreCase | RegexOptions.Singleline);
        return m.Success ? TT.FromDecl(m.Groups[2].Value) : null;
    }

    static void Bind(sqlite3_stmt st, int i, object v)
    {
        switch (v)
        {
            case null: raw.sqlite3_bind_null(st, i); break;
            case long l: raw.sqlite3_bind_int64(st, i, l); break;
            case bool b: raw.sqlite3_bind_int64(st, i, b ? 1 : 0); break;
            case double d: raw.sqlite3_bind_double(st, i, d); break;
            case decimal m:
                // A decimal with a fraction is bound as a double, so digits beyond double
                // precision are lost, while SQL Server keeps decimal values exact.
                if (m == decimal.Truncate(m) && Math.Abs(m) < long.MaxValue) raw.sqlite3_bind_int64(st, i, (long)m);
                else raw.sqlite3_bind_double(st, i, (double)m);
                break;
            case DateTime t: raw.sqlite3_bind_text(st, i, t.ToString(TT.DateFmt, System.Globalization.CultureInfo.InvariantCulture)); break;
            case byte[] b: raw.sqlite3_bind_blob(st, i, b); break;
            default: raw.sqlite3_bind_text(st, i, Convert.ToString(v, System.Globalization.CultureInfo.InvariantCulture)); break;
        }
    }

    /// <summary>The statement's first keyword, upper case, after comments and spaces.</summary>
    static string FirstWord(string s)
    {
        int i = 0;
        while (i < s.Length)
        {
            if (char.IsWhiteSpace(s[i])) i++;
            else if (string.CompareOrdinal(s, i, "--", 0, 2) == 0) { i = s.IndexOf('\n', i); if (i < 0) return ""; }
            else if (string.CompareOrdinal(s, i, "/*", 0, 2) == 0) { i = s.IndexOf("*/", i, StringComparison.Ordinal); if (i < 0) return ""; i += 2; }
            else break;
        }
        int j = i;
        while (j < s.Length && char.IsLetter(s[j])) j++;
        return s[i..j].ToUpperInvariant();
    }
}
