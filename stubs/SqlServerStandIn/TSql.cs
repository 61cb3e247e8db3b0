// Stands in for SQL Server: reads T-SQL and rewrites it into the SQLite dialect.
using System.Globalization;
using System.Text;

namespace SqlServerStandIn;

/// <summary>
/// Splits T-SQL into tokens, cuts batches into statements and rewrites each statement into SQLite
/// SQL by swapping tokens. Only the constructs handled below are translated, and everything else
/// reaches SQLite as written. Unlike SQL Server, nothing here checks names or types.
/// </summary>
enum TK { Word, Var, Str, Num, Sym }

/// <summary>One token; Quoted marks a [bracketed] or "quoted" name, which never counts as a keyword.</summary>
class Tok
{
    public TK Kind;
    public string Text;
    public bool Quoted;
    public Tok(TK kind, string text, bool quoted = false) { Kind = kind; Text = text; Quoted = quoted; }
    public bool Is(params string[] words) => Kind == TK.Word && !Quoted && words.Any(w => string.Equals(w, Text, StringComparison.OrdinalIgnoreCase));
    public bool IsSym(string s) => Kind == TK.Sym && Text == s;
    public override string ToString() => Kind switch
    {
        TK.Str => "'" + Text.Replace("'", "''") + "'",
        TK.Word when Quoted => "\"" + Text.Replace("\"", "\"\"") + "\"",
        _ => Text
    };
}

/// <summary>A declared type: varchar(20), decimal(10,2), int ...</summary>
class TypeSpec
{
    public string Name;
    public int? Length, Scale;
    public bool Max;
    public bool IsInt => Name is "int" or "integer" or "bigint" or "smallint" or "tinyint";
    public bool IsText => Name.Contains("char") || Name is "text" or "ntext";
    public bool IsDate => Name.Contains("date");
    public bool IsNumeric => Name is "decimal" or "numeric" or "money" or "float" or "real";

    /// <summary>Reads a type at tokens[i] and moves i past it.</summary>
    public static TypeSpec Read(List<Tok> t, ref int i)
    {
        var ts = new TypeSpec { Name = t[i++].Text.ToLowerInvariant() };
        if (i < t.Count && t[i].IsSym("("))
        {
            i++;
            if (t[i].Is("max")) ts.Max = true; else ts.Length = int.Parse(t[i].Text);
            i++;
            if (t[i].IsSym(",")) { ts.Scale = int.Parse(t[i + 1].Text); i += 2; }
            i++;
        }
        return ts;
    }

    public static TypeSpec Parse(string decl)
    {
        if (string.IsNullOrEmpty(decl)) return null;
        int i = 0;
        return Read(TSql.Lex(decl), ref i);
    }
}

static class TSql
{
    public static List<Tok> Lex(string s)
    {
        var list = new List<Tok>();
        int i = 0;
        while (i < s.Length)
        {
            char c = s[i];
            if (char.IsWhiteSpace(c)) { i++; continue; }
            if (c == '-' && At(s, i + 1) == '-') { while (i < s.Length && s[i] != '\n') i++; continue; }
            if (c == '/' && At(s, i + 1) == '*')
            {
                int e = s.IndexOf("*/", i + 2, StringComparison.Ordinal);
                i = e < 0 ? s.Length : e + 2;
                continue;
            }
            if ((c == 'N' || c == 'n') && At(s, i + 1) == '\'') { i++; c = '\''; }
            if (c == '\'' || c == '[' || c == '"')
            {
                char close = c == '[' ? ']' : c;
                var sb = new StringBuilder();
                i++;
                while (i < s.Length)
                {
                    if (s[i] == close)
                    {
                        if (At(s, i + 1) == close) { sb.Append(close); i += 2; continue; }
                        break;
                    }
                    sb.Append(s[i++]);
                }
                i++;
                list.Add(c == '\'' ? new Tok(TK.Str, sb.ToString()) : new Tok(TK.Word, sb.ToString(), true));
                continue;
            }
            int start = i;
            if (char.IsDigit(c) || (c == '.' && char.IsDigit(At(s, i + 1))))
            {
                if (c == '0' && (At(s, i + 1) == 'x' || At(s, i + 1) == 'X')) i += 2;
                while (i < s.Length && (char.IsLetterOrDigit(s[i]) || s[i] == '.' ||
                       ((s[i] == '+' || s[i] == '-') && (s[i - 1] == 'e' || s[i - 1] == 'E') && !s.Substring(start, i - start).StartsWith("0x")))) i++;
                list.Add(new Tok(TK.Num, s.Substring(start, i - start)));
                continue;
            }
            if (c == '@' || char.IsLetter(c) || c == '_' || c == '#')
            {
                i++;
                while (i < s.Length && (char.IsLetterOrDigit(s[i]) || s[i] == '_' || s[i] == '@' || s[i] == '#' || s[i] == '$')) i++;
                string w = s.Substring(start, i - start);
                // T-SQL variable names ignore case; SQLite parameter names do not, so they are kept in lower case.
                list.Add(c == '@' ? new Tok(TK.Var, w.ToLowerInvariant()) : new Tok(TK.Word, w));
                continue;
            }
            string two = i + 1 < s.Length ? s.Substring(i, 2) : "";
            if (two is "<=" or ">=" or "<>" or "!=" or "!<" or "!>" or "||")
            {
                list.Add(new Tok(TK.Sym, two == "!<" ? ">=" : two == "!>" ? "<=" : two));
                i += 2;
                continue;
            }
            list.Add(new Tok(TK.Sym, c.ToString()));
            i++;
        }
        return list;
    }

    static char At(string s, int i) => i < s.Length ? s[i] : '\0';

    public static string Render(IEnumerable<Tok> t) => string.Join(" ", t);

    /// <summary>
    /// Cuts a batch into statements: at `;`, and where a keyword starts a new statement (T-SQL needs no separator).
    /// CREATE PROCEDURE and CREATE VIEW take the rest of the batch, as in T-SQL.
    /// </summary>
    public static List<List<Tok>> Split(List<Tok> t)
    {
        var all = new List<List<Tok>>();
        var cur = new List<Tok>();
        int depth = 0, cases = 0;
        for (int i = 0; i < t.Count; i++)
        {
            var k = t[i];
            if (cur.Count == 0 && k.Is("CREATE", "ALTER") && i + 1 < t.Count && t[i + 1].Is("PROC", "PROCEDURE", "VIEW"))
            {
                cur.AddRange(t.Skip(i));
                while (cur.Count > 0 && cur[^1].IsSym(";")) cur.RemoveAt(cur.Count - 1);
                break;
            }
            if (depth == 0 && k.IsSym(";"))
            {
                if (cur.Count > 0) all.Add(cur);
                cur = new List<Tok>();
                continue;
            }
            if (depth == 0 && cases == 0 && cur.Count > 0 && StartsStatement(cur, k))
            {
                all.Add(cur);
                cur = new List<Tok>();
            }
            if (k.IsSym("(")) depth++;
            else if (k.IsSym(")")) depth--;
            else if (k.Is("CASE")) cases++;
            else if (k.Is("END") && cases > 0) cases--;
            cur.Add(k);
        }
        if (cur.Count > 0) all.Add(cur);
        return all;
    }

    static bool StartsStatement(List<Tok> cur, Tok k)
    {
        var first = cur[0];
        var prev = cur[^1];
        if (k.Is("INSERT", "EXEC", "EXECUTE", "CREATE", "DROP", "ALTER", "TRUNCATE", "PRINT", "USE", "DECLARE",
                 "COMMIT", "ROLLBACK", "RETURN", "BEGIN", "END", "IF", "WHILE")) return true;
        if (k.Is("UPDATE", "DELETE")) return !prev.Is("ON");
        if (k.Is("SET")) return !first.Is("UPDATE") && !prev.Is("DELETE", "UPDATE");
        if (k.Is("SELECT"))
        {
            if (prev.Is("UNION", "ALL", "EXCEPT", "INTERSECT")) return false;
            if (first.Is("INSERT")) return cur.Any(x => x.Is("VALUES", "SELECT"));
            return true;
        }
        return false;
    }

    public static int Close(List<Tok> t, int open)
    {
        int depth = 0;
        for (int i = open; i < t.Count; i++)
        {
            if (t[i].IsSym("(")) depth++;
            else if (t[i].IsSym(")") && --depth == 0) return i;
        }
        throw new StandInError(102, "Incorrect syntax: unbalanced parentheses.");
    }

    /// <summary>The comma-separated parts between the parenthesis at open and its match.</summary>
    public static List<List<Tok>> Args(List<Tok> t, int open, int close)
    {
        var args = new List<List<Tok>> { new List<Tok>() };
        int depth = 0;
        for (int i = open + 1; i < close; i++)
        {
            if (t[i].IsSym("(")) depth++;
            else if (t[i].IsSym(")")) depth--;
            if (depth == 0 && t[i].IsSym(",")) { args.Add(new List<Tok>()); continue; }
            args[^1].Add(t[i]);
        }
        return args;
    }

    static readonly Dictionary<string, string> DateStyles = new()
    {
        ["101"] = "%m/%d/%Y", ["103"] = "%d/%m/%Y", ["104"] = "%d.%m.%Y", ["105"] = "%d-%m-%Y", ["108"] = "%H:%M:%S",
        ["110"] = "%m-%d-%Y", ["111"] = "%Y/%m/%d", ["112"] = "%Y%m%d", ["120"] = "%Y-%m-%d %H:%M:%S", ["121"] = "%Y-%m-%d %H:%M:%f",
    };

    /// <summary>The SQLite type for a CAST: keeps SQLite's own affinity rules except that dates stay text.</summary>
    static string CastType(TypeSpec ts) => ts.IsText || ts.IsDate ? "TEXT" : ts.IsInt || ts.Name == "bit" ? "INTEGER" :
        ts.Name is "float" or "real" ? "REAL" : "NUMERIC";

    /// <summary>
    /// Rewrites one statement's tokens into SQLite SQL. isText tells whether a name (column or @variable) holds
    /// text, which decides whether `+` joins strings.
    /// </summary>
    public static List<Tok> Rewrite(List<Tok> src, Func<Tok, bool?> isText)
    {
        var t = new List<Tok>(src);
        for (int i = 0; i < t.Count; i++)
        {
            var k = t[i];
            // db.dbo.name / dbo.name / db..name: the schema part goes; another database is an attached one, WELNONO is main.
            if (k.Kind == TK.Word && k.Text.Equals("dbo", StringComparison.OrdinalIgnoreCase) && i + 1 < t.Count && t[i + 1].IsSym("."))
            {
                t.RemoveRange(i, 2);
                if (i > 1 && t[i - 2].Is("WELNONO")) t[i - 2] = new Tok(TK.Word, "main");
                i--;
                continue;
            }
            if (k.IsSym(".") && i + 1 < t.Count && t[i + 1].IsSym(".")) { t.RemoveAt(i); i--; continue; }
            if (k.Kind == TK.Var && k.Text == "@@identity") { t.RemoveAt(i); t.InsertRange(i, Lex("last_insert_rowid()")); continue; }
            if (k.Kind == TK.Var && k.Text == "@@rowcount") { t.RemoveAt(i); t.InsertRange(i, Lex("changes()")); continue; }
            bool call = i + 1 < t.Count && t[i + 1].IsSym("(") && !k.Quoted;
            if (!call) continue;
            if (k.Is("ISNULL")) t[i] = new Tok(TK.Word, "IFNULL");
            else if (k.Is("SUBSTRING")) t[i] = new Tok(TK.Word, "substr");
            else if (k.Is("SCOPE_IDENTITY")) t[i] = new Tok(TK.Word, "last_insert_rowid");
            else if (k.Is("GETDATE"))
            {
                // SQLite's datetime() gives whole seconds, unlike SQL Server's GETDATE, which
                // keeps milliseconds in steps of about 3 ms.
                t.RemoveRange(i, Close(t, i + 1) - i + 1);
                t.InsertRange(i, Lex("(datetime('now','localtime'))"));
            }
            else if (k.Is("LEN"))
            {
                // LEN ignores trailing blanks.
                int close = Close(t, i + 1);
                t.Insert(close, new Tok(TK.Sym, ")"));
                t[i] = new Tok(TK.Word, "length");
                t.InsertRange(i + 2, Lex("rtrim("));
            }
            else if (k.Is("CONVERT", "CAST"))
            {
                int close = Close(t, i + 1);
                var args = Args(t, i + 1, close);
                List<Tok> typeToks, expr;
                string style = null;
                if (k.Is("CONVERT"))
                {
                    typeToks = args[0];
                    expr = args[1];
                    if (args.Count > 2) style = args[2][0].Text;
                }
                else
                {
                    var all = args[0];
                    int asAt = all.FindLastIndex(x => x.Is("AS"));
                    expr = all.GetRange(0, asAt);
                    typeToks = all.GetRange(asAt + 1, all.Count - asAt - 1);
                }
                int p = 0;
                var ts = TypeSpec.Read(typeToks, ref p);
                var repl = new List<Tok>();
                // A style is used only for a text target with one of the listed date styles. Any
                // other style is silently dropped here, whereas SQL Server applies it (for example
                // to money) or raises an error for an invalid one.
                if (ts.IsText && style != null && DateStyles.TryGetValue(style, out var fmt))
                    repl.AddRange(Lex("strftime('" + fmt + "',"));
                else repl.AddRange(Lex("CAST("));
                repl.AddRange(expr);
                if (repl[0].Is("strftime")) repl.Add(new Tok(TK.Sym, ")"));
                else repl.AddRange(Lex(" AS " + CastType(ts) + ")"));
                // A text type with no length is not cut here, while SQL Server gives varchar in
                // CAST and CONVERT a default length of 30.
                if (ts.IsText && ts.Length != null)
                {
                    repl.InsertRange(0, Lex("substr("));
                    repl.AddRange(Lex(", 1, " + ts.Length + ")"));
                }
                t.RemoveRange(i, close - i + 1);
                t.InsertRange(i, repl);
            }
        }
        RewriteTop(t);
        if (t.Count > 1 && t[0].Is("DELETE") && !t[1].Is("FROM")) t.Insert(1, new Tok(TK.Word, "FROM"));
        RewritePlus(t, isText);
        return t;
    }

    /// <summary>SELECT [DISTINCT] TOP n ... becomes SELECT [DISTINCT] ... LIMIT n, at the end of that SELECT.</summary>
    static void RewriteTop(List<Tok> t)
    {
        for (int i = 0; i < t.Count; i++)
        {
            if (!t[i].Is("SELECT")) continue;
            int at = i + 1;
            if (at < t.Count && t[at].Is("DISTINCT", "ALL")) at++;
            if (at >= t.Count || !t[at].Is("TOP")) continue;
            int end = at + 2;
            List<Tok> count;
            if (t[at + 1].IsSym("("))
            {
                end = Close(t, at + 1) + 1;
                count = t.GetRange(at + 1, end - at - 1);
            }
            else count = new List<Tok> { t[at + 1] };
            bool percent = end < t.Count && t[end].Is("PERCENT");
            if (percent) end++;
            t.RemoveRange(at, end - at);
            int depth = 0, stop = at;
            for (; stop < t.Count; stop++)
            {
                if (t[stop].IsSym("(")) depth++;
                else if (t[stop].IsSym(")") && --depth < 0) break;
                else if (depth == 0 && t[stop].Is("UNION", "EXCEPT", "INTERSECT")) break;
            }
            // Any PERCENT, not only 100, drops the limit here. SQL Server returns that share of
            // the rows: TOP 50 PERCENT of 10 rows gives 5.
            if (percent) continue;   // TOP 100 PERCENT: no limit
            t.Insert(stop, new Tok(TK.Word, "LIMIT"));
            t.InsertRange(stop + 1, count);
        }
    }

    /// <summary>`a + b` joins strings in T-SQL when an operand is text; SQLite spells that `||`.</summary>
    static void RewritePlus(List<Tok> t, Func<Tok, bool?> isText)
    {
        for (int i = 1; i < t.Count - 1; i++)
        {
            if (!t[i].IsSym("+")) continue;
            bool? left = Operand(t, i - 1, -1, isText), right = Operand(t, i + 1, 1, isText);
            // When neither side is known to be text, `+` stays numeric addition in SQLite. SQL
            // Server would still join two varchar values by their declared types.
            if ((left == true && right != false) || (right == true && left != false)) t[i] = new Tok(TK.Sym, "||");
        }
    }

    /// <summary>Whether the operand next to a `+` is text (true), a number (false) or unknown (null).</summary>
    static bool? Operand(List<Tok> t, int i, int dir, Func<Tok, bool?> isText)
    {
        var k = t[i];
        if (k.Kind == TK.Str) return true;
        if (k.Kind == TK.Num) return false;
        if (k.IsSym("||")) return true;
        if (k.Kind == TK.Var) return isText(k);
        if (k.Kind == TK.Word)
        {
            if (dir > 0 && i + 1 < t.Count && t[i + 1].IsSym("(")) return FunctionText(t, i);
            if (dir > 0 && i + 2 < t.Count && t[i + 1].IsSym(".")) return isText(t[i + 2]);
            return isText(k);
        }
        if (dir < 0 && k.IsSym(")"))
        {
            int depth = 0, open = i;
            for (; open >= 0; open--)
            {
                if (t[open].IsSym(")")) depth++;
                else if (t[open].IsSym("(") && --depth == 0) break;
            }
            if (open > 0 && t[open - 1].Kind == TK.Word) return FunctionText(t, open - 1);
            return open + 1 < i ? Operand(t, i - 1, -1, isText) : null;
        }
        if (dir > 0 && k.IsSym("(")) return Operand(t, i + 1, 1, isText);
        return null;
    }

    static bool? FunctionText(List<Tok> t, int i)
    {
        if (t[i].Is("upper", "lower", "ltrim", "rtrim", "trim", "substr", "replace", "strftime", "char", "printf")) return true;
        if (t[i].Is("length", "count", "sum", "avg", "abs", "round", "instr", "last_insert_rowid", "changes")) return false;
        if (t[i].Is("CAST"))
        {
            int close = Close(t, i + 1);
            return t[close - 1].Is("TEXT") ? true : t[close - 1].Is("INTEGER", "REAL", "NUMERIC") ? false : null;
        }
        return null;
    }

    public static string Upper(List<Tok> t, int i) => i < t.Count && t[i].Kind == TK.Word ? t[i].Text.ToUpperInvariant() : "";

    public static string Invariant(object v) => Convert.ToString(v, CultureInfo.InvariantCulture);
}
