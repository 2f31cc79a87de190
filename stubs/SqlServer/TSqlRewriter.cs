// Stand-in for SQL Server's T-SQL dialect: not the real product. Rewrites the T-SQL that the client sends
// (shared/inventory/db.md section 3) into SQL that SQLite takes. A small scanner keeps string literals,
// quoted names and comments apart, so only code outside them is changed.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Text;
using System.Text.RegularExpressions;

namespace SqlServerStandIn
{
    public static class TSqlRewriter
    {
        enum K { Ws, Str, Word, Num, Op }

        sealed class T
        {
            public K Kind; public string Text;
            public T(K k, string t) { Kind = k; Text = t; }
        }

        // Words that never stand for a column, so "END > 0" is not taken for a column compared with a number.
        static readonly HashSet<string> Keywords = new HashSet<string>(StringComparer.OrdinalIgnoreCase)
        {
            "select", "from", "where", "and", "or", "not", "on", "end", "then", "else", "when", "case", "null", "is",
            "in", "as", "by", "having", "set", "values", "between", "like", "exists", "distinct", "all", "union", "join"
        };

        static readonly Regex DateLiteral = new Regex(
            @"^(\d{4})[/-](\d{1,2})[/-](\d{1,2})(?:[ T](\d{1,2}):(\d{1,2})(?::(\d{1,2})(?:\.(\d{1,7}))?)?)?$");

        /// <summary>Rewrites one batch of T-SQL into SQLite's dialect.</summary>
        public static string Rewrite(string sql)
        {
            if (string.IsNullOrEmpty(sql)) return sql;
            var t = Scan(sql);
            // Unlike SQL Server, this loop maps ISNULL to SQLite's ifnull, which returns the
            // chosen argument unchanged, while ISNULL converts its result to the first argument's
            // type. It also maps both @@IDENTITY and SCOPE_IDENTITY to last_insert_rowid(), which
            // gives the rowid of the latest insert on the connection, including one made by a
            // trigger, while SCOPE_IDENTITY sees only inserts in the current scope.
            for (int i = 0; i < t.Count; i++)
            {
                var x = t[i];
                // Every string literal that matches DateLiteral is reformatted, wherever it
                // stands. SQL Server keeps a literal as written and reads it as a date only where
                // a date is expected, so a date-shaped text stored in a text column keeps its form
                // there but not here.
                if (x.Kind == K.Str) x.Text = DateText(x.Text);
                else if (x.Kind == K.Word && x.Text.Trim('[', ']', '"').Equals("dbo", StringComparison.OrdinalIgnoreCase) && Is(Next(t, i), ".")) DropDbo(t, ref i);
                else if (x.Kind == K.Word && Is(x, "isnull") && Is(Next(t, i), "(")) x.Text = "ifnull";
                else if (x.Kind == K.Word && Is(x, "@@identity")) x.Text = "last_insert_rowid()";
                else if (x.Kind == K.Word && Is(x, "scope_identity") && Is(Next(t, i), "(")) x.Text = "last_insert_rowid";
            }
            Concat(t);
            Converts(t);
            Top(t);
            Output(t);
            Compare(t);
            var sb = new StringBuilder();
            foreach (var x in t) sb.Append(x.Text);
            return sb.ToString();
        }

        // ---- scanner ----
        static List<T> Scan(string s)
        {
            var r = new List<T>();
            int i = 0, n = s.Length;
            while (i < n)
            {
                char c = s[i]; int st = i;
                if (char.IsWhiteSpace(c)) { while (i < n && char.IsWhiteSpace(s[i])) i++; r.Add(new T(K.Ws, s.Substring(st, i - st))); }
                else if (c == '-' && i + 1 < n && s[i + 1] == '-') { while (i < n && s[i] != '\n') i++; r.Add(new T(K.Ws, s.Substring(st, i - st))); }
                else if (c == '/' && i + 1 < n && s[i + 1] == '*')
                {
                    int e = s.IndexOf("*/", i + 2, StringComparison.Ordinal); i = e < 0 ? n : e + 2;
                    r.Add(new T(K.Ws, s.Substring(st, i - st)));
                }
                else if (c == '\'' || ((c == 'N' || c == 'n') && i + 1 < n && s[i + 1] == '\'' && (i == 0 || !IsWordChar(s[i - 1]))))
                {
                    // N'..' becomes '..': SQLite text is Unicode already.
                    if (c != '\'') { i++; st = i; }
                    i++;
                    while (i < n) { if (s[i] == '\'') { if (i + 1 < n && s[i + 1] == '\'') { i += 2; continue; } i++; break; } i++; }
                    r.Add(new T(K.Str, s.Substring(st, i - st)));
                }
                else if (c == '[' || c == '"')
                {
                    char close = c == '[' ? ']' : '"'; i++;
                    while (i < n && s[i] != close) i++;
                    i = Math.Min(n, i + 1); r.Add(new T(K.Word, s.Substring(st, i - st)));
                }
                else if (char.IsDigit(c) || (c == '.' && i + 1 < n && char.IsDigit(s[i + 1])))
                {
                    while (i < n && (char.IsLetterOrDigit(s[i]) || s[i] == '.')) i++;
                    r.Add(new T(K.Num, s.Substring(st, i - st)));
                }
                else if (IsWordChar(c) || c == '@' || c == '#')
                {
                    i++; while (i < n && (IsWordChar(s[i]) || s[i] == '@' || s[i] == '#' || s[i] == '$')) i++;
                    r.Add(new T(K.Word, s.Substring(st, i - st)));
                }
                else
                {
                    string two = i + 1 < n ? s.Substring(i, 2) : "";
                    if (two == "<=" || two == ">=" || two == "<>" || two == "!=" || two == "||") i += 2; else i++;
                    r.Add(new T(K.Op, s.Substring(st, i - st)));
                }
            }
            return r;
        }

        static bool IsWordChar(char c) => char.IsLetterOrDigit(c) || c == '_' || c > 127;

        // ---- helpers over the token list ----
        static bool Is(T x, string s) => x != null && string.Equals(x.Text, s, StringComparison.OrdinalIgnoreCase);
        static int NextIndex(List<T> t, int i) { i++; while (i < t.Count && t[i].Kind == K.Ws) i++; return i; }
        static int PrevIndex(List<T> t, int i) { i--; while (i >= 0 && t[i].Kind == K.Ws) i--; return i; }
        static T Next(List<T> t, int i) { int j = NextIndex(t, i); return j < t.Count ? t[j] : null; }
        static T At(List<T> t, int i) => i >= 0 && i < t.Count ? t[i] : null;

        static int Match(List<T> t, int open)
        {
            int d = 0;
            for (int i = open; i < t.Count; i++)
            {
                if (Is(t[i], "(")) d++;
                else if (Is(t[i], ")") && --d == 0) return i;
            }
            return t.Count - 1;
        }

        static int MatchBack(List<T> t, int close)
        {
            int d = 0;
            for (int i = close; i >= 0; i--)
            {
                if (Is(t[i], ")")) d++;
                else if (Is(t[i], "(") && --d == 0) return i;
            }
            return 0;
        }

        // Where the statement (or the bracketed query) that holds token i ends: at ';' or ')' of the same level, else the end.
        static int ScopeEnd(List<T> t, int i)
        {
            int d = 0;
            for (; i < t.Count; i++)
            {
                if (Is(t[i], "(")) d++;
                else if (Is(t[i], ")")) { if (d-- == 0) break; }
                else if (Is(t[i], ";") && d == 0) break;
            }
            while (i > 0 && t[i - 1].Kind == K.Ws) i--;
            return i;
        }

        // Culture-written dates such as '2026/12/5' or '2026/12/5 0:00:00' become 'yyyy-MM-dd HH:mm:ss.fff'.
        static string DateText(string lit)
        {
            if (lit.Length < 2) return lit;
            var m = DateLiteral.Match(lit.Substring(1, lit.Length - 2));
            if (!m.Success) return lit;
            try
            {
                int G(int k) => m.Groups[k].Success ? int.Parse(m.Groups[k].Value, CultureInfo.InvariantCulture) : 0;
                var frac = m.Groups[7].Success ? (m.Groups[7].Value + "000000").Substring(0, 7) : "0";
                var d = new DateTime(G(1), G(2), G(3), G(4), G(5), G(6)).AddTicks(long.Parse(frac, CultureInfo.InvariantCulture));
                return "'" + d.ToString("yyyy-MM-dd HH:mm:ss.fff", CultureInfo.InvariantCulture) + "'";
            }
            catch (ArgumentOutOfRangeException) { return lit; }
        }

        // dbo.X and Catalog.dbo.X become X.
        static void DropDbo(List<T> t, ref int i)
        {
            int from = i, p = PrevIndex(t, i);
            if (Is(At(t, p), ".") && At(t, PrevIndex(t, p))?.Kind == K.Word) from = PrevIndex(t, p);
            int to = NextIndex(t, i);
            t.RemoveRange(from, to - from + 1);
            i = from - 1;
        }

        // ---- '+' between strings becomes '||' ----
        static bool IsCall(List<T> t, int w, string name) => t[w].Kind == K.Word && Is(t[w], name) && Is(Next(t, w), "(");

        // A convert(...) or cast(...) call whose target type is text.
        static bool IsTextConversion(List<T> t, int open)
        {
            int w = PrevIndex(t, open);
            if (w < 0) return false;
            int close = Match(t, open);
            if (IsCall(t, w, "convert")) return IsTextType(Next(t, open));
            if (IsCall(t, w, "cast"))
            {
                for (int k = open + 1; k < close; k++)
                    if (Is(t[k], "as")) return IsTextType(Next(t, k));
            }
            return false;
        }

        static bool IsTextType(T x) => x != null && Regex.IsMatch(x.Text.Trim('[', ']'), "^(n?(var)?char|n?text|sysname)$", RegexOptions.IgnoreCase);

        // The operand before index p (its last token at p): returns its first token, and whether it is text.
        static int OperandBack(List<T> t, int p, out bool text)
        {
            text = false;
            if (p < 0) return p;
            if (t[p].Kind == K.Str) { text = true; return p; }
            if (Is(t[p], ")"))
            {
                int open = MatchBack(t, p);
                text = IsTextConversion(t, open);
                int w = PrevIndex(t, open);
                return w >= 0 && t[w].Kind == K.Word && !Keywords.Contains(t[w].Text) ? w : open;
            }
            while (t[p].Kind == K.Word && Is(At(t, PrevIndex(t, p)), ".") && At(t, PrevIndex(t, PrevIndex(t, p)))?.Kind == K.Word)
                p = PrevIndex(t, PrevIndex(t, p));
            return p;
        }

        // The operand that starts at index q: returns its last token, and whether it is text.
        static int OperandFwd(List<T> t, int q, out bool text)
        {
            text = false;
            if (q >= t.Count) return q;
            if (t[q].Kind == K.Str) { text = true; return q; }
            if (t[q].Kind == K.Word && Is(Next(t, q), "("))
            {
                int open = NextIndex(t, q);
                text = IsTextConversion(t, open);
                return Match(t, open);
            }
            if (Is(t[q], "(")) return Match(t, q);
            while (t[q].Kind == K.Word && Is(Next(t, q), ".") && Next(t, NextIndex(t, q))?.Kind == K.Word)
                q = NextIndex(t, NextIndex(t, q));
            return q;
        }

        // A chain a + b + c whose operands include a string literal or a conversion to text is a concatenation.
        static void Concat(List<T> t)
        {
            for (int i = 0; i < t.Count; i++)
            {
                if (!Is(t[i], "+")) continue;
                var plus = new List<int> { i };
                bool text;
                OperandBack(t, PrevIndex(t, i), out text);
                int j = i;
                while (true)
                {
                    int last = OperandFwd(t, NextIndex(t, j), out bool tx);
                    text |= tx;
                    int nx = NextIndex(t, last);
                    if (nx < t.Count && Is(t[nx], "+")) { plus.Add(nx); j = nx; } else break;
                }
                if (text) foreach (int p in plus) t[p].Text = "||";
                i = j;
            }
        }

        // ---- convert(type, x[, style]) ----
        static void Converts(List<T> t)
        {
            for (int i = t.Count - 1; i >= 0; i--)
            {
                if (!IsCall(t, i, "convert")) continue;
                int open = NextIndex(t, i), close = Match(t, open);
                var args = new List<string>(); var cur = new StringBuilder(); int d = 0;
                for (int k = open + 1; k < close; k++)
                {
                    if (Is(t[k], "(")) d++; else if (Is(t[k], ")")) d--;
                    if (d == 0 && Is(t[k], ",")) { args.Add(cur.ToString().Trim()); cur.Clear(); } else cur.Append(t[k].Text);
                }
                args.Add(cur.ToString().Trim());
                if (args.Count < 2) continue;
                // A conversion to a date type leaves the expression unchanged. A style argument is
                // used only for text types with the styles listed in the next check. SQL Server
                // converts the value to the date type and applies any style, so style 103 reads
                // '05/12/2026' with the day first, while here the style is ignored.
                var type = Regex.Match(args[0], @"^\[?(\w+)\]?\s*(?:\(\s*(\w+)\s*\))?$");
                string name = type.Groups[1].Value.ToLowerInvariant(), expr = args[1], repl;
                bool textType = Regex.IsMatch(name, "^(n?(var)?char|n?text)$");
                if (textType && args.Count > 2 && int.TryParse(type.Groups[2].Value, out int len) && Regex.IsMatch(args[2], "^(20|21|23|120|121|126)$"))
                    // Style 120 cut to 10 characters is the date part; SQL Server compares it with datetimes as that
                    // day's midnight, so it is written as that midnight.
                    repl = len == 10 ? "(substr(" + expr + ",1,10)||' 00:00:00.000')" : "substr(" + expr + ",1," + len + ")";
                else if (name.Contains("date") || name == "smalldatetime") repl = "(" + expr + ")";
                else repl = "CAST(" + expr + " AS " + args[0] + ")";
                t.RemoveRange(i + 1, close - i);
                t[i] = new T(K.Word, repl);
            }
        }

        // ---- select top n -> limit n ----
        static void Top(List<T> t)
        {
            for (int i = 0; i < t.Count; i++)
            {
                if (!Is(t[i], "top")) continue;
                int p = PrevIndex(t, i);
                if (Is(At(t, p), "distinct") || Is(At(t, p), "all")) p = PrevIndex(t, p);
                if (!Is(At(t, p), "select")) continue;
                int q = NextIndex(t, i), end;
                string n;
                if (At(t, q)?.Kind == K.Num) { n = t[q].Text; end = q; }
                else if (Is(At(t, q), "(")) { end = Match(t, q); n = Text(t, q + 1, end); }
                else continue;
                t.RemoveRange(i, end - i + 1);
                int at = ScopeEnd(t, i);
                t.Insert(at, new T(K.Word, " LIMIT " + n.Trim()));
            }
        }

        // ---- output inserted.X -> returning X ----
        static void Output(List<T> t)
        {
            for (int i = 0; i < t.Count; i++)
            {
                if (!Is(t[i], "output")) continue;
                int q = NextIndex(t, i);
                if (!(Is(At(t, q), "inserted") || Is(At(t, q), "deleted")) || !Is(Next(t, q), ".")) continue;
                int k = i + 1;
                while (k < t.Count && !(t[k].Kind == K.Word && Regex.IsMatch(t[k].Text, "^(values|select|default|from|where)$", RegexOptions.IgnoreCase))) k++;
                string cols = Regex.Replace(Text(t, i + 1, k), @"\b(inserted|deleted)\s*\.\s*", "", RegexOptions.IgnoreCase).Trim();
                t.RemoveRange(i, k - i);
                int at = ScopeEnd(t, i);
                t.Insert(at, new T(K.Word, " RETURNING " + cols));
            }
        }

        // ---- column <, >, <=, >= number: compared as numbers, as SQL Server converts the text column ----
        static void Compare(List<T> t)
        {
            for (int i = 0; i < t.Count; i++)
            {
                if (t[i].Kind != K.Op || !Regex.IsMatch(t[i].Text, "^(<|>|<=|>=)$")) continue;
                int l = PrevIndex(t, i), r = NextIndex(t, i);
                if ((Is(At(t, r), "-") || Is(At(t, r), "+")) && At(t, NextIndex(t, r))?.Kind == K.Num) r = NextIndex(t, r);
                if (At(t, r)?.Kind == K.Num && IsColumn(t, l))
                {
                    int first = OperandBack(t, l, out _);
                    Wrap(t, first, l);
                }
                else if (At(t, l)?.Kind == K.Num && IsColumn(t, OperandFwd(t, r, out _)) && At(t, r)?.Kind == K.Word)
                {
                    Wrap(t, r, OperandFwd(t, r, out _));
                }
            }
        }

        static bool IsColumn(List<T> t, int i)
        {
            var x = At(t, i);
            return x != null && x.Kind == K.Word && !x.Text.StartsWith("@") && !Keywords.Contains(x.Text);
        }

        static void Wrap(List<T> t, int from, int to)
        {
            t.Insert(to + 1, new T(K.Op, " AS NUMERIC)"));
            t.Insert(from, new T(K.Word, "CAST("));
        }

        static string Text(List<T> t, int from, int to)
        {
            var sb = new StringBuilder();
            for (int k = from; k < to && k < t.Count; k++) sb.Append(t[k].Text);
            return sb.ToString();
        }
    }
}
