// Stand-in for SQL Server, for tests and local runs: reads the T-SQL the project sends (tokens, statements,
// IF/ELSE, BEGIN..END) and rewrites the parts SQLite lacks into SQLite's dialect.
using System.Globalization;
using System.Text;
using System.Text.RegularExpressions;

namespace SqlServerStandIn;

enum TK { Word, Name, Str, Num, Var, Sym, Raw }

sealed class Tok
{
    public readonly TK K; public readonly string T;
    public Tok(TK k, string t) { K = k; T = t; }
    public bool Is(string w) => K == TK.Word && string.Equals(T, w, StringComparison.OrdinalIgnoreCase);
    public bool IsSym(string s) => K == TK.Sym && T == s;
    public bool IsIdent => K == TK.Word || K == TK.Name;
    public string U => T.ToUpperInvariant();
    public override string ToString() => K switch
    {
        TK.Name => Quote(T),
        TK.Str => "'" + T.Replace("'", "''") + "'",
        TK.Word when !Regex.IsMatch(T, "^[A-Za-z_][A-Za-z0-9_]*$") => Quote(T),
        _ => T
    };
    public static string Quote(string n) => "\"" + n.Replace("\"", "\"\"") + "\"";
}

abstract class Stmt { }
sealed class SimpleStmt : Stmt { public List<Tok> T; }
sealed class IfStmt : Stmt { public List<Tok> Cond; public Stmt Then, Else; }
sealed class BlockStmt : Stmt { public readonly List<Stmt> Body = new(); }

/// <summary>An error reported to the client as an ERROR token (number and message as SQL Server words them).</summary>
sealed class SqlError : Exception
{
    public readonly int Number;
    public SqlError(int number, string message) : base(message) { Number = number; }
}

static class TSql
{
    public static List<Tok> Tokenize(string s)
    {
        var l = new List<Tok>();
        int i = 0, n = s.Length;
        while (i < n)
        {
            char c = s[i];
            if (char.IsWhiteSpace(c)) { i++; continue; }
            if (c == '-' && i + 1 < n && s[i + 1] == '-') { while (i < n && s[i] != '\n') i++; continue; }
            if (c == '/' && i + 1 < n && s[i + 1] == '*') { int e = s.IndexOf("*/", i + 2, StringComparison.Ordinal); i = e < 0 ? n : e + 2; continue; }
            if ((c == 'N' || c == 'n') && i + 1 < n && s[i + 1] == '\'') { i++; c = '\''; }
            if (c == '\'' || c == '[' || c == '"')
            {
                char close = c == '[' ? ']' : c;
                var sb = new StringBuilder();
                i++;
                while (true)
                {
                    if (i >= n) throw new SqlError(105, "Unclosed quotation mark after the character string '" + sb + "'.");
                    if (s[i] == close) { if (i + 1 < n && s[i + 1] == close) { sb.Append(close); i += 2; continue; } i++; break; }
                    sb.Append(s[i++]);
                }
                l.Add(new Tok(c == '\'' ? TK.Str : TK.Name, sb.ToString()));
                continue;
            }
            if (c == '@')
            {
                int st = i; i++;
                if (i < n && s[i] == '@') i++;
                while (i < n && IsWordChar(s[i])) i++;
                l.Add(new Tok(TK.Var, s.Substring(st, i - st)));
                continue;
            }
            if (char.IsDigit(c) || (c == '.' && i + 1 < n && char.IsDigit(s[i + 1])))
            {
                int st = i;
                if (c == '0' && i + 1 < n && (s[i + 1] == 'x' || s[i + 1] == 'X'))
                {
                    i += 2; while (i < n && Uri.IsHexDigit(s[i])) i++;
                    l.Add(new Tok(TK.Raw, "X'" + s.Substring(st + 2, i - st - 2) + "'"));
                    continue;
                }
                while (i < n && (char.IsDigit(s[i]) || s[i] == '.')) i++;
                if (i < n && (s[i] == 'e' || s[i] == 'E') && i + 1 < n && (char.IsDigit(s[i + 1]) || s[i + 1] == '-' || s[i + 1] == '+'))
                { i += 2; while (i < n && char.IsDigit(s[i])) i++; }
                l.Add(new Tok(TK.Num, s.Substring(st, i - st)));
                continue;
            }
            if (IsWordChar(c))
            {
                int st = i;
                while (i < n && IsWordChar(s[i])) i++;
                l.Add(new Tok(TK.Word, s.Substring(st, i - st)));
                continue;
            }
            if (i + 1 < n && new[] { "<=", ">=", "<>", "!=", "!<", "!>", "||" }.Contains(s.Substring(i, 2)))
            { l.Add(new Tok(TK.Sym, s.Substring(i, 2))); i += 2; continue; }
            l.Add(new Tok(TK.Sym, c.ToString()));
            i++;
        }
        return l;
    }

    static bool IsWordChar(char c) => char.IsLetterOrDigit(c) || c == '_' || c == '#' || c == '$';

    public static string Join(IEnumerable<Tok> t) => string.Join(" ", t);

    // ---------------------------------------------------------------- statements

    static readonly HashSet<string> Starters = new(StringComparer.OrdinalIgnoreCase)
    {
        "SELECT", "INSERT", "UPDATE", "DELETE", "IF", "BEGIN", "COMMIT", "ROLLBACK", "SAVE", "CREATE", "ALTER", "DROP",
        "SET", "USE", "DECLARE", "EXEC", "EXECUTE", "PRINT", "RETURN", "TRUNCATE", "BACKUP", "RESTORE", "DBCC", "WHILE"
    };

    public static List<Stmt> Parse(string sql) => Parse(Tokenize(sql));

    public static List<Stmt> Parse(List<Tok> toks)
    {
        var p = new Parser { T = toks };
        var l = new List<Stmt>();
        while (true)
        {
            p.SkipSemis();
            if (p.I >= toks.Count) break;
            l.Add(p.One());
        }
        return l;
    }

    sealed class Parser
    {
        public List<Tok> T; public int I;
        Tok At(int k) => I + k < T.Count ? T[I + k] : null;
        public void SkipSemis() { while (I < T.Count && T[I].IsSym(";")) I++; }

        public Stmt One()
        {
            var t = T[I];
            if (t.Is("IF"))
            {
                I++;
                var cond = Read(true);
                if (cond.Count == 0 || I >= T.Count) throw new SqlError(102, "Incorrect syntax near 'IF'.");
                var st = new IfStmt { Cond = cond, Then = One() };
                SkipSemis();
                if (At(0)?.Is("ELSE") == true) { I++; st.Else = One(); }
                return st;
            }
            if (t.Is("BEGIN") && !(At(1) is { } b && (b.Is("TRAN") || b.Is("TRANSACTION") || b.Is("DISTRIBUTED"))))
            {
                I++;
                var blk = new BlockStmt();
                while (true)
                {
                    SkipSemis();
                    if (I >= T.Count) throw new SqlError(102, "Incorrect syntax near 'BEGIN'.");
                    if (T[I].Is("END")) { I++; break; }
                    blk.Body.Add(One());
                }
                return blk;
            }
            if (t.Is("ELSE") || t.Is("END")) throw new SqlError(156, $"Incorrect syntax near the keyword '{t.T}'.");
            if ((t.Is("CREATE") || t.Is("ALTER")) && At(1) is { } k &&
                (k.Is("VIEW") || k.Is("PROC") || k.Is("PROCEDURE") || k.Is("FUNCTION") || k.Is("TRIGGER")))
            {
                var rest = T.GetRange(I, T.Count - I);
                I = T.Count;
                while (rest.Count > 0 && rest[^1].IsSym(";")) rest.RemoveAt(rest.Count - 1);
                return new SimpleStmt { T = rest };
            }
            return new SimpleStmt { T = Read(false) };
        }

        // Reads a statement (or an IF condition) up to ';', the next statement's first keyword, or ELSE/END.
        List<Tok> Read(bool cond)
        {
            var s = new List<Tok>();
            int depth = 0, cases = 0;
            bool cte = I < T.Count && T[I].Is("WITH"); // WITH x AS (...) SELECT: the first SELECT outside parentheses is its own
            while (I < T.Count)
            {
                var t = T[I];
                if (depth == 0 && s.Count > 0)
                {
                    if (t.IsSym(";")) { if (!cond) I++; break; }
                    if (t.K == TK.Word && cases == 0 && (t.Is("ELSE") || t.Is("END"))) break;
                    if (t.K == TK.Word && Starters.Contains(t.T) && (cond || Splits(s, t, At(1))) && !(cte && t.Is("SELECT"))) break;
                }
                if (t.IsSym("(")) depth++;
                else if (t.IsSym(")")) depth--;
                else if (t.Is("CASE")) cases++;
                else if (t.Is("SELECT") && depth == 0) cte = false;
                else if (t.Is("END") && cases > 0) cases--;
                s.Add(t);
                I++;
            }
            return s;
        }

        static bool Splits(List<Tok> s, Tok t, Tok next)
        {
            string first = s[0].U, prev = s[^1].K == TK.Word ? s[^1].U : "";
            if (prev is "ON" or "UNION" or "ALL" or "EXCEPT" or "INTERSECT" or "WITH") return false;
            return t.U switch
            {
                "SELECT" => !(first == "INSERT" && !s.Any(x => x.Is("VALUES"))),
                "SET" => !(first == "UPDATE" || (first == "ALTER" && s.Count > 1 && s[1].Is("DATABASE"))),
                "ALTER" => !(first == "ALTER" && next?.Is("COLUMN") == true),
                "DROP" => !(first == "ALTER" && (next?.Is("COLUMN") == true || next?.Is("CONSTRAINT") == true)),
                _ => true
            };
        }
    }

    /// <summary>Splits a script into batches at lines holding only GO.</summary>
    public static List<string> SplitGo(string script) =>
        Regex.Split(script, @"^\s*GO\s*;?\s*$", RegexOptions.Multiline | RegexOptions.IgnoreCase)
             .Where(b => b.Trim().Length > 0).ToList();

    // ---------------------------------------------------------------- rewrites

    public sealed class Rewritten
    {
        public string Sql;
        public readonly HashSet<string> Views = new(StringComparer.OrdinalIgnoreCase);    // catalog views to materialize
        public readonly HashSet<string> Catalogs = new(StringComparer.OrdinalIgnoreCase); // other databases named db..table
        public readonly HashSet<string> Vars = new(StringComparer.OrdinalIgnoreCase);
    }

    static readonly Dictionary<string, string> SysViews = new(StringComparer.OrdinalIgnoreCase)
    {
        ["sys.databases"] = "sys_databases", ["sys.views"] = "sys_views", ["sys.tables"] = "sys_tables", ["sys.objects"] = "sysobjects",
        ["information_schema.tables"] = "information_schema_tables", ["information_schema.columns"] = "information_schema_columns",
        ["sys.master_files"] = "sys_master_files", ["sys.database_files"] = "sys_database_files",
    };

    static readonly Regex UsDate = new(@"^(\d{1,2})/(\d{1,2})/(\d{4})(?:\s+(\d{1,2}):(\d{2})(?::(\d{2})(?:\.(\d{1,3}))?)?)?$");

    /// <summary>T-SQL expression/statement tokens to SQLite text.</summary>
    public static Rewritten Rewrite(List<Tok> src, long rowCount = 0, int tranCount = 0)
    {
        var r = new Rewritten();
        var t = new List<Tok>(src);
        // names: db..t / db.dbo.t -> db.t ; dbo.x -> x ; catalog views -> temp tables
        for (int i = 0; i < t.Count; i++)
        {
            bool afterDot = i > 0 && t[i - 1].IsSym(".");
            if (!t[i].IsIdent || afterDot) continue;
            if (i + 3 < t.Count && t[i + 1].IsSym(".") && t[i + 2].IsSym(".") && t[i + 3].IsIdent)
            { r.Catalogs.Add(t[i].T); t[i] = new Tok(TK.Name, t[i].T); t.RemoveAt(i + 2); continue; }
            if (i + 4 < t.Count && t[i + 1].IsSym(".") && t[i + 2].IsIdent && t[i + 2].T.Equals("dbo", StringComparison.OrdinalIgnoreCase) && t[i + 3].IsSym(".") && t[i + 4].IsIdent)
            { r.Catalogs.Add(t[i].T); t[i] = new Tok(TK.Name, t[i].T); t.RemoveRange(i + 1, 2); continue; }
            if (t[i].T.Equals("dbo", StringComparison.OrdinalIgnoreCase) && i + 2 < t.Count && t[i + 1].IsSym(".") && t[i + 2].IsIdent)
            { t.RemoveRange(i, 2); i--; continue; }
            if (i + 2 < t.Count && t[i + 1].IsSym(".") && t[i + 2].IsIdent && SysViews.TryGetValue(t[i].T + "." + t[i + 2].T, out var v))
            { r.Views.Add(v); t[i] = new Tok(TK.Name, v); t.RemoveRange(i + 1, 2); continue; }
            if (t[i].T.Equals("sysobjects", StringComparison.OrdinalIgnoreCase) && !(i + 1 < t.Count && t[i + 1].IsSym("(")))
            { r.Views.Add("sysobjects"); t[i] = new Tok(TK.Name, "sysobjects"); }
        }
        for (int i = 0; i < t.Count; i++)
        {
            var k = t[i];
            if (k.K == TK.Var)
            {
                switch (k.U)
                {
                    // Both @@IDENTITY and SCOPE_IDENTITY() (rewritten below) become SQLite's
                    // last_insert_rowid(); SQL Server keeps them apart, @@IDENTITY seeing
                    // identities inserted by triggers and SCOPE_IDENTITY() only those of the
                    // current scope.
                    case "@@IDENTITY": t[i] = new Tok(TK.Raw, "last_insert_rowid()"); break;
                    case "@@ROWCOUNT": t[i] = new Tok(TK.Num, rowCount.ToString(CultureInfo.InvariantCulture)); break;
                    case "@@TRANCOUNT": t[i] = new Tok(TK.Num, tranCount.ToString(CultureInfo.InvariantCulture)); break;
                    // @@ERROR always reads 0 here, whereas SQL Server gives the number of the
                    // error raised by the previous statement.
                    case "@@ERROR": t[i] = new Tok(TK.Num, "0"); break;
                    default: if (!k.T.StartsWith("@@")) r.Vars.Add(k.T); break;
                }
            }
            else if (k.K == TK.Str && UsDate.Match(k.T) is { Success: true } m)
            {
                int G(int g) => m.Groups[g].Success ? int.Parse(m.Groups[g].Value, CultureInfo.InvariantCulture) : 0;
                try
                {
                    var d = new DateTime(G(3), G(1), G(2), G(4), G(5), G(6)).AddMilliseconds(m.Groups[7].Success ? int.Parse(m.Groups[7].Value.PadRight(3, '0')) : 0);
                    t[i] = new Tok(TK.Str, Values.DateText(d));
                }
                catch (ArgumentOutOfRangeException) { throw new SqlError(242, "The conversion of a varchar data type to a datetime data type resulted in an out-of-range value."); }
            }
            else if (k.K == TK.Word && i + 2 < t.Count && t[i + 1].IsSym("(") && t[i + 2].IsSym(")") && (k.Is("getdate") || k.Is("scope_identity")))
            {
                // GETDATE() becomes SQLite's local time, which is whole seconds, while SQL
                // Server's datetime result carries milliseconds.
                t[i] = new Tok(TK.Raw, k.Is("getdate") ? "(datetime('now','localtime'))" : "last_insert_rowid()");
                t.RemoveRange(i + 1, 2);
            }
            else if (k.Is("COLLATE") && i + 1 < t.Count)
                t[i + 1] = new Tok(TK.Word, t[i + 1].T.Contains("_CS_", StringComparison.OrdinalIgnoreCase) ? "BINARY" : "NOCASE");
            else if (k.Is("dateadd") && TruncDay(t, i)) { }
            else if (k.Is("CONVERT") && i + 1 < t.Count && t[i + 1].IsSym("(") && t.FindIndex(i + 2, x => x.IsSym(",")) is int c and > 0)
            {   // CONVERT(type, x) -> CAST(x AS type); text types become TEXT
                int e = Close(t, i + 1);
                string type = Join(t.GetRange(i + 2, c - i - 2));
                // Every character type in CONVERT becomes TEXT, so a length such as varchar(10)
                // does not truncate the value as it does in SQL Server.
                if (type.Contains("CHAR", StringComparison.OrdinalIgnoreCase)) type = "TEXT";
                var expr = t.GetRange(c + 1, e - c - 1);
                t.RemoveRange(i, e - i + 1);
                t.InsertRange(i, new[] { new Tok(TK.Word, "CAST"), new Tok(TK.Sym, "(") }.Concat(expr).Concat(new[] { new Tok(TK.Raw, " AS " + type), new Tok(TK.Sym, ")") }));
            }
        }
        // TOP n / TOP (n) -> LIMIT n at the end of that SELECT
        for (int i = 0; i < t.Count; i++)
        {
            if (!t[i].Is("SELECT")) continue;
            int j = i + 1;
            if (j < t.Count && (t[j].Is("DISTINCT") || t[j].Is("ALL"))) j++;
            if (j >= t.Count || !t[j].Is("TOP")) continue;
            int end;
            string n;
            if (j + 3 < t.Count && t[j + 1].IsSym("(") && t[j + 3].IsSym(")")) { n = t[j + 2].ToString(); end = j + 4; }
            else if (j + 1 < t.Count) { n = t[j + 1].ToString(); end = j + 2; }
            else throw new SqlError(102, "Incorrect syntax near 'TOP'.");
            t.RemoveRange(j, end - j);
            int depth = 0, k = j;
            for (; k < t.Count; k++)
            {
                if (t[k].IsSym("(")) depth++;
                else if (t[k].IsSym(")") && --depth < 0) break;
            }
            t.Insert(k, new Tok(TK.Raw, "LIMIT " + n));
        }
        // DELETE tbl WHERE -> DELETE FROM tbl WHERE
        if (t.Count > 1 && t[0].Is("DELETE") && !t[1].Is("FROM")) t.Insert(1, new Tok(TK.Word, "FROM"));
        r.Sql = Join(t);
        return r;
    }

    // dateadd(dd, datediff(dd, 0, X), 0) (the day of X at midnight) -> datetime(date(X))
    static bool TruncDay(List<Tok> t, int i)
    {
        bool P(int k, Func<Tok, bool> f) => i + k < t.Count && f(t[i + k]);
        bool Dd(Tok x) => x.Is("dd") || x.Is("day") || x.Is("d");
        if (!(P(1, x => x.IsSym("(")) && P(2, Dd) && P(3, x => x.IsSym(",")) && P(4, x => x.Is("datediff")) && P(5, x => x.IsSym("("))
              && P(6, Dd) && P(7, x => x.IsSym(",")) && P(8, x => x.T == "0") && P(9, x => x.IsSym(",")))) return false;
        int depth = 0, k = i + 10;
        for (; k < t.Count; k++)
        {
            if (t[k].IsSym("(")) depth++;
            else if (t[k].IsSym(")") && --depth < 0) break;
        }
        if (!(k + 3 < t.Count && t[k + 1].IsSym(",") && t[k + 2].T == "0" && t[k + 3].IsSym(")"))) return false;
        var inner = t.GetRange(i + 10, k - i - 10);
        t.RemoveRange(i, k + 4 - i);
        t.Insert(i, new Tok(TK.Raw, "datetime(date(" + Join(inner) + "))"));
        return true;
    }

    /// <summary>Removes SQL Server storage clauses: (NON)CLUSTERED, WITH FILLFACTOR = n, WITH (...), ON [PRIMARY], TEXTIMAGE_ON x.</summary>
    public static List<Tok> StripStorage(List<Tok> src)
    {
        var t = new List<Tok>();
        for (int i = 0; i < src.Count; i++)
        {
            var k = src[i];
            // CLUSTERED, NONCLUSTERED and ROWGUIDCOL are dropped, so an index keeps no clustered
            // row order and a ROWGUIDCOL column is an ordinary column; in SQL Server these set the
            // index kind and the table's row GUID column.
            if (k.Is("CLUSTERED") || k.Is("NONCLUSTERED") || k.Is("ROWGUIDCOL")) continue;
            if (k.Is("WITH") && i + 1 < src.Count && src[i + 1].Is("FILLFACTOR")) { i += 3; continue; }
            if (k.Is("WITH") && i + 1 < src.Count && src[i + 1].IsSym("("))
            { int d = 0; for (i++; i < src.Count; i++) { if (src[i].IsSym("(")) d++; else if (src[i].IsSym(")") && --d == 0) break; } continue; }
            if ((k.Is("ON") || k.Is("TEXTIMAGE_ON")) && i + 1 < src.Count && src[i + 1].IsIdent && src[i + 1].T.Equals("PRIMARY", StringComparison.OrdinalIgnoreCase)) { i++; continue; }
            t.Add(k);
        }
        return t;
    }

    /// <summary>Splits tokens at commas outside parentheses.</summary>
    public static List<List<Tok>> SplitCommas(List<Tok> t)
    {
        var l = new List<List<Tok>> { new() };
        int d = 0;
        foreach (var k in t)
        {
            if (k.IsSym("(")) d++;
            else if (k.IsSym(")")) d--;
            if (d == 0 && k.IsSym(",")) { l.Add(new()); continue; }
            l[^1].Add(k);
        }
        return l.Where(x => x.Count > 0).ToList();
    }

    /// <summary>Index of the ')' closing the '(' at position open.</summary>
    public static int Close(List<Tok> t, int open)
    {
        int d = 0;
        for (int i = open; i < t.Count; i++)
        {
            if (t[i].IsSym("(")) d++;
            else if (t[i].IsSym(")") && --d == 0) return i;
        }
        throw new SqlError(102, "Incorrect syntax near ')'.");
    }

    /// <summary>Object name from tokens at i ([dbo].[x], dbo.x, x); returns the last part and moves i past it.</summary>
    public static string ObjectName(List<Tok> t, ref int i)
    {
        if (i >= t.Count || !t[i].IsIdent) throw new SqlError(102, "Incorrect syntax: an object name was expected.");
        string name = t[i++].T;
        // Any database or schema part before the name is dropped, so dbo.x and other.x give the
        // same name here, unlike SQL Server, which resolves the object in the named schema and
        // database.
        while (i + 1 < t.Count && t[i].IsSym(".") && t[i + 1].IsIdent) { name = t[i + 1].T; i += 2; }
        return name;
    }
}
