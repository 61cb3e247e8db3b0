// Stands in for SQL Server: runs the rewritten statements on SQLite, one client at a time.
using System.Globalization;
using System.Text.RegularExpressions;
using Microsoft.Data.Sqlite;
using SQLitePCL;

namespace SqlServerStandIn;

enum Kind { Int, Bit, DateTime, Decimal, Float, Text, Binary }

class Column
{
    public string Name;
    public Kind Kind;
    public int Size = 4, Precision = 18, Scale, Pad;
    public bool Max;
}

class ResultSet
{
    public List<Column> Columns = new();
    public List<object[]> Rows = new();
}

/// <summary>What one statement gave: rows, a row count, an error, a transaction change.</summary>
class Outcome
{
    public ResultSet Result;
    public long Count = -1;
    public ushort CurCmd;
    public bool InProc, ProcEnd;
    public string Error, Proc;
    public int ErrorNo;
    public byte TranEnv;
    public long TranId;
}

class Client
{
    public int TranCount;
    public long TranId;
}

class StandInError : Exception
{
    public readonly int Number;
    public StandInError(int number, string message) : base(message) { Number = number; }
}

partial class Engine
{
    static long sTranIds;
    readonly SqliteConnection mDb;
    readonly string mDataDir;
    readonly object mGate = new();
    Client mOwner;
    Dictionary<string, bool> mTextColumns;

    public Engine(string dataDir)
    {
        mDataDir = dataDir;
        mDb = new SqliteConnection("Data Source=" + Path.Combine(dataDir, "WELNONO.db"));
        mDb.Open();
        // SQL Server compares strings without regard to case or trailing blanks; text columns are declared COLLATE NOCASE
        // and NOCASE is redefined here so (from this program) it also ignores trailing blanks.
        mDb.CreateCollation("NOCASE", (a, b) => string.Compare(a.TrimEnd(' '), b.TrimEnd(' '), StringComparison.OrdinalIgnoreCase));
        // Commits are not flushed to disk, so a crash can lose them, whereas SQL Server keeps a
        // committed transaction.
        Sql("PRAGMA synchronous = OFF");
        Sql("CREATE TABLE IF NOT EXISTS StandInProcedure (Name TEXT PRIMARY KEY COLLATE NOCASE, Params TEXT, Body TEXT)");
        foreach (var f in Directory.GetFiles(dataDir, "*.db"))
            if (Path.GetFileName(f) != "WELNONO.db") Attach(Path.GetFileNameWithoutExtension(f));
    }

    void Sql(string sql)
    {
        using var cmd = mDb.CreateCommand();
        cmd.CommandText = sql;
        cmd.ExecuteNonQuery();
    }

    void Attach(string name)
    {
        Sql("ATTACH DATABASE '" + Path.Combine(mDataDir, name + ".db").Replace("'", "''") + "' AS \"" + name + "\"");
        Sql("PRAGMA \"" + name + "\".synchronous = OFF");
    }

    // ---------------------------------------------------------------- requests

    public List<Outcome> RunBatch(Client s, string sql) => Guarded(s, () => Exec(s, sql, new Dictionary<string, object>(), false, null));

    public List<Outcome> RunRpc(Client s, string name, List<KeyValuePair<string, object>> prms)
    {
        name = ProcName(name);
        if (name.Equals("sp_reset_connection", StringComparison.OrdinalIgnoreCase)) { Reset(s); return new List<Outcome>(); }
        return Guarded(s, () =>
        {
            if (!name.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase))
                return Call(s, name, prms.Select(p => new KeyValuePair<string, object>(p.Key.Length == 0 ? null : p.Key.ToLowerInvariant(), p.Value)).ToList());
            // sp_executesql: statement, declaration of the parameters, then their values by name.
            var vars = new Dictionary<string, object>();
            var decl = prms.Count > 1 ? ParseParams(TSql.Lex((string)prms[1].Value)) : new List<Param>();
            foreach (var p in prms.Skip(2))
            {
                string n = p.Key.ToLowerInvariant();
                var d = decl.Find(x => x.Name == n);
                vars[n] = d != null ? Coerce(p.Value, d.Type) : Normal(p.Value);
            }
            return Exec(s, (string)prms[0].Value, vars, true, null);
        });
    }

    /// <summary>Runs the work while this client holds the database; a client inside a transaction keeps it until the end.</summary>
    List<Outcome> Guarded(Client s, Func<List<Outcome>> work)
    {
        lock (mGate)
        {
            var until = DateTime.UtcNow.AddSeconds(30);
            // The whole database belongs to one client at a time, and a wait ends with error 1222
            // after 30 seconds; SQL Server locks only the rows and pages a statement touches and
            // by default waits without a limit.
            while (mOwner != null && mOwner != s)
            {
                var left = until - DateTime.UtcNow;
                if (left <= TimeSpan.Zero || !Monitor.Wait(mGate, left))
                    return new List<Outcome> { new Outcome { Error = "Lock request time out period exceeded.", ErrorNo = 1222 } };
            }
            mOwner = s;
        }
        try { return work(); }
        finally { Release(s); }
    }

    void Release(Client s)
    {
        lock (mGate)
        {
            if (mOwner == s && s.TranCount == 0) { mOwner = null; Monitor.PulseAll(mGate); }
        }
    }

    /// <summary>Connection reset or close: an open transaction is rolled back.</summary>
    public void Reset(Client s)
    {
        if (s.TranCount > 0 && mOwner == s)
        {
            try { Sql("ROLLBACK"); } catch (SqliteException) { }
        }
        s.TranCount = 0;
        Release(s);
    }

    /// <summary>A transaction-manager request (BEGIN, COMMIT, ROLLBACK).</summary>
    public List<Outcome> RunTm(Client s, params string[] what) => Guarded(s, () =>
    {
        var outs = new List<Outcome>();
        foreach (var w in what)
        {
            outs.Add(Transact(s, w));
            if (outs[^1].Error != null) break;
        }
        return outs;
    });

    /// <summary>BEGIN nests; COMMIT ends the outermost; ROLLBACK ends all, as in T-SQL.</summary>
    Outcome Transact(Client s, string what)
    {
        if (what == "BEGIN")
        {
            if (s.TranCount++ > 0) return new Outcome();
            Sql("BEGIN");
            s.TranId = Interlocked.Increment(ref sTranIds);
            return new Outcome { TranEnv = 8, TranId = s.TranId };
        }
        if (s.TranCount == 0)
            return new Outcome { Error = "The " + what + " TRANSACTION request has no corresponding BEGIN TRANSACTION.", ErrorNo = what == "COMMIT" ? 3902 : 3903 };
        if (what == "COMMIT" && --s.TranCount > 0) return new Outcome();
        s.TranCount = 0;
        Sql(what);
        return new Outcome { TranEnv = (byte)(what == "COMMIT" ? 9 : 10), TranId = s.TranId };
    }

    // ---------------------------------------------------------------- statements

    public List<Outcome> Exec(Client s, string sql, Dictionary<string, object> vars, bool inProc, string proc)
    {
        var outs = new List<Outcome>();
        foreach (var st in TSql.Split(TSql.Lex(sql)))
        {
            try
            {
                Statement(s, st, vars, inProc, outs);
                if (outs.Count > 0 && outs[^1].Error != null) break;
            }
            catch (Exception ex) when (ex is SqliteException || ex is StandInError || ex is FormatException || ex is OverflowException)
            {
                var (no, msg) = ex is StandInError se ? (se.Number, se.Message) : Translate(ex.Message);
                Console.Error.WriteLine("SQL error " + no + ": " + msg + "\n    in: " + TSql.Render(st));
                outs.Add(new Outcome { Error = msg, ErrorNo = no, InProc = inProc, Proc = proc });
                // The batch stops at its first failing statement; in SQL Server many errors, such
                // as a duplicate key or a NULL in a NOT NULL column, end only that statement and
                // the batch goes on.
                break;
            }
        }
        return outs;
    }

    static (int, string) Translate(string msg)
    {
        // Any UNIQUE failure is reported as a primary key violation, where SQL Server gives 2627
        // with UNIQUE KEY wording for a unique constraint and 2601 for a unique index; errors not
        // matched below all get number 50000.
        if (msg.Contains("UNIQUE constraint failed")) return (2627, "Violation of PRIMARY KEY constraint. Cannot insert duplicate key (" + msg + ").");
        if (msg.StartsWith("NOT NULL constraint failed: "))
        {
            var col = msg.Substring(28).Split('.');
            return (515, "Cannot insert the value NULL into column '" + col[^1] + "', table '" + col[0] + "'; column does not allow nulls.");
        }
        if (msg.StartsWith("no such table: ")) return (208, "Invalid object name '" + msg.Substring(15) + "'.");
        if (msg.StartsWith("no such column: ")) return (207, "Invalid column name '" + msg.Substring(16) + "'.");
        if (msg.Contains("syntax error")) return (102, "Incorrect syntax: " + msg);
        return (50000, msg);
    }

    void Statement(Client s, List<Tok> st, Dictionary<string, object> vars, bool inProc, List<Outcome> outs)
    {
        string w0 = TSql.Upper(st, 0), w1 = TSql.Upper(st, 1);
        switch (w0)
        {
            // These statements do nothing here: SET options such as NOCOUNT or XACT_ABORT have no
            // effect, SET @x = ... assigns nothing, PRINT sends no message and USE does not switch
            // database.
            case "SET": case "USE": case "PRINT": case "END": return;
            case "BEGIN":
                if (w1 is "TRAN" or "TRANSACTION") outs.Add(Transact(s, "BEGIN"));
                return;
            case "COMMIT": case "ROLLBACK":
                outs.Add(Transact(s, w0));
                return;
            case "EXEC": case "EXECUTE":
                ExecText(s, st, vars, outs);
                return;
            case "CREATE": case "ALTER":
                if (w1 is "PROC" or "PROCEDURE") { StoreProcedure(st, w0 == "ALTER"); return; }
                if (w1 == "DATABASE") { if (!Databases().Contains(st[2].Text, StringComparer.OrdinalIgnoreCase)) Attach(st[2].Text); return; }
                if (w1 == "TABLE") { CreateTable(TSql.Rewrite(st, _ => null)); return; }
                break;
            case "DROP":
                if (w1 is "PROC" or "PROCEDURE")
                {
                    Run("DELETE FROM StandInProcedure WHERE Name = @n", new Dictionary<string, object> { ["@n"] = ProcName(TSql.Render(st.Skip(2))) }, 0);
                    return;
                }
                break;
        }
        var sql = TSql.Render(TSql.Rewrite(st, k => IsText(k, vars)));
        ushort cmd = w0 switch { "SELECT" => 0xC1, "INSERT" => 0xC3, "DELETE" => 0xC4, "UPDATE" => 0xC5, _ => 0 };
        var res = Run(sql, vars, cmd);
        res.InProc = inProc;
        outs.Add(res);
        if (w0 is "CREATE" or "DROP" or "ALTER") mTextColumns = null;
    }

    List<string> Databases()
    {
        var names = new List<string>();
        var rs = Run("PRAGMA database_list", new Dictionary<string, object>(), 0).Result;
        foreach (var r in rs.Rows) names.Add((string)r[1]);
        return names;
    }

    /// <summary>Whether a column name or @variable holds text; null when unknown.</summary>
    bool? IsText(Tok k, Dictionary<string, object> vars)
    {
        if (k.Kind == TK.Var) return vars.TryGetValue(k.Text, out var v) && v != null ? v is string : null;
        if (mTextColumns == null)
        {
            // Column name -> text or not, over every table; a name typed both ways stays unknown.
            var map = new Dictionary<string, bool>(StringComparer.OrdinalIgnoreCase);
            var seen = new HashSet<string>(StringComparer.OrdinalIgnoreCase);
            foreach (var db in Databases())
            {
                var tables = Run("SELECT name FROM \"" + db + "\".sqlite_master WHERE type = 'table'", new Dictionary<string, object>(), 0).Result;
                foreach (var tr in tables.Rows)
                {
                    var cols = Run("PRAGMA \"" + db + "\".table_info(\"" + tr[0] + "\")", new Dictionary<string, object>(), 0).Result;
                    foreach (var c in cols.Rows)
                    {
                        var ts = TypeSpec.Parse((string)c[2]);
                        string n = (string)c[1];
                        bool text = ts != null && ts.IsText;
                        if (seen.Add(n)) map[n] = text;
                        else if (map.TryGetValue(n, out var was) && was != text) map.Remove(n);
                    }
                }
            }
            mTextColumns = map;
        }
        return mTextColumns.TryGetValue(k.Text, out var t) ? t : null;
    }

    /// <summary>
    /// CREATE TABLE: the IDENTITY column becomes INTEGER PRIMARY KEY AUTOINCREMENT (so last_insert_rowid() is its value)
    /// and a declared key beside it becomes UNIQUE; text columns compare as SQL Server does (COLLATE NOCASE);
    /// CLUSTERED, ROWGUIDCOL, COLLATE x, (max) and what follows the column list go.
    /// </summary>
    void CreateTable(List<Tok> t)
    {
        int open = t.FindIndex(k => k.IsSym("("));
        var name = t.GetRange(2, open - 2);
        var defs = TSql.Args(t, open, TSql.Close(t, open));
        bool identity = defs.Any(d => d.Any(k => k.Is("IDENTITY")));
        long seed = 1;
        foreach (var def in defs)
        {
            def.RemoveAll(k => k.Is("CLUSTERED", "NONCLUSTERED", "ROWGUIDCOL"));
            int col = def.FindIndex(k => k.Is("COLLATE"));
            if (col >= 0) def.RemoveRange(col, 2);
            int pk = def.FindIndex(k => k.Is("PRIMARY"));
            if (identity && pk >= 0 && !def.Any(k => k.Is("IDENTITY"))) def.RemoveRange(pk, 2);
            if (identity && pk >= 0 && !def.Any(k => k.Is("IDENTITY"))) def.Insert(pk, new Tok(TK.Word, "UNIQUE"));
            if (def[0].Is("CONSTRAINT", "PRIMARY", "UNIQUE", "FOREIGN", "CHECK")) continue;
            int p = 1;
            var ts = TypeSpec.Read(def, ref p);
            if (ts.Max) { def.RemoveRange(2, 3); p = 2; }
            int id = def.FindIndex(k => k.Is("IDENTITY"));
            if (id >= 0)
            {
                int idEnd = id + 1;
                if (idEnd < def.Count && def[idEnd].IsSym("("))
                {
                    int c = TSql.Close(def, idEnd);
                    // Only the seed of IDENTITY(seed, increment) is read, so every identity here
                    // grows by 1 whatever increment SQL Server was given.
                    seed = long.Parse(TSql.Args(def, idEnd, c)[0][0].Text);
                    idEnd = c + 1;
                }
                def.RemoveRange(id, idEnd - id);
                def.RemoveAll(k => k.Is("PRIMARY", "KEY"));
                def.RemoveRange(1, p - 1);
                def.InsertRange(1, TSql.Lex("INTEGER PRIMARY KEY AUTOINCREMENT"));
            }
            else if (ts.IsText) def.InsertRange(p, TSql.Lex("COLLATE NOCASE"));
        }
        Run("CREATE TABLE " + TSql.Render(name) + " (" + string.Join(", ", defs.Select(TSql.Render)) + ")", new Dictionary<string, object>(), 0);
        if (seed != 1)
            Run("INSERT INTO " + (name.Count > 1 ? name[0] + "." : "") + "sqlite_sequence (name, seq) VALUES ('" + name[^1].Text.Replace("'", "''") + "', " + (seed - 1) + ")",
                new Dictionary<string, object>(), 0);
        mTextColumns = null;
    }

    /// <summary>Prepares one SQLite statement, binds the @variables, and reads its rows or its row count.</summary>
    Outcome Run(string sql, Dictionary<string, object> vars, ushort curCmd)
    {
        var db = mDb.Handle;
        if (raw.sqlite3_prepare_v2(db, sql, out sqlite3_stmt stmt, out string tail) != raw.SQLITE_OK) throw Fail();
        using (stmt)
        {
            if (!string.IsNullOrWhiteSpace(tail) && tail.Trim() != ";") throw new StandInError(102, "Incorrect syntax near '" + tail.Trim() + "'.");
            for (int i = 1; i <= raw.sqlite3_bind_parameter_count(stmt); i++)
            {
                string n = raw.sqlite3_bind_parameter_name(stmt, i).utf8_to_string();
                if (!vars.TryGetValue(n, out var v)) throw new StandInError(137, "Must declare the scalar variable \"" + n + "\".");
                int rc = v switch
                {
                    null => raw.sqlite3_bind_null(stmt, i),
                    long l => raw.sqlite3_bind_int64(stmt, i, l),
                    double d => raw.sqlite3_bind_double(stmt, i, d),
                    byte[] b => raw.sqlite3_bind_blob(stmt, i, b),
                    _ => raw.sqlite3_bind_text(stmt, i, (string)v),
                };
                if (rc != raw.SQLITE_OK) throw Fail();
            }
            int cols = raw.sqlite3_column_count(stmt);
            var rows = new List<object[]>();
            int step;
            while ((step = raw.sqlite3_step(stmt)) == raw.SQLITE_ROW)
            {
                var row = new object[cols];
                for (int i = 0; i < cols; i++)
                    row[i] = raw.sqlite3_column_type(stmt, i) switch
                    {
                        raw.SQLITE_INTEGER => raw.sqlite3_column_int64(stmt, i),
                        raw.SQLITE_FLOAT => raw.sqlite3_column_double(stmt, i),
                        raw.SQLITE_TEXT => raw.sqlite3_column_text(stmt, i).utf8_to_string(),
                        raw.SQLITE_BLOB => raw.sqlite3_column_blob(stmt, i).ToArray(),
                        _ => null,
                    };
                rows.Add(row);
            }
            if (step != raw.SQLITE_DONE) throw Fail();
            if (cols == 0) return new Outcome { Count = curCmd != 0 ? raw.sqlite3_changes(db) : -1, CurCmd = curCmd };
            var rs = new ResultSet();
            for (int i = 0; i < cols; i++)
            {
                // SQLite names an expression without an alias by its text; SQL Server leaves it without a name.
                string name = raw.sqlite3_column_name(stmt, i).utf8_to_string();
                if (raw.sqlite3_column_origin_name(stmt, i).utf8_to_string() == null && !Regex.IsMatch(name, "^[A-Za-z_][A-Za-z0-9_]*$")) name = "";
                rs.Columns.Add(Types.Describe(name, raw.sqlite3_column_decltype(stmt, i).utf8_to_string(), rows, i));
            }
            foreach (var row in rows)
                for (int i = 0; i < cols; i++) row[i] = Types.ToColumn(row[i], rs.Columns[i]);
            rs.Rows = rows;
            return new Outcome { Result = rs, Count = rows.Count, CurCmd = 0xC1 };
        }
    }

    SqliteException Fail() => new SqliteException(raw.sqlite3_errmsg(mDb.Handle).utf8_to_string(), raw.sqlite3_errcode(mDb.Handle));

    // ---------------------------------------------------------------- values

    /// <summary>A client value as SQLite stores it: null, long, double, string or byte[].</summary>
    static object Normal(object v) => v switch
    {
        null => null,
        bool b => b ? 1L : 0L,
        byte or short or int or long => Convert.ToInt64(v),
        float or double or decimal => Convert.ToDouble(v),
        DateTime d => Types.DateText(d),
        byte[] => v,
        _ => TSql.Invariant(v),
    };

    /// <summary>A value converted to a declared parameter type, as SQL Server converts on assignment.</summary>
    static object Coerce(object v, TypeSpec t)
    {
        v = Normal(v);
        if (v == null || t == null) return v;
        if (t.IsInt || t.Name == "bit")
        {
            long l = v is string s ? (t.Name == "bit" && bool.TryParse(s.Trim(), out var bl) ? (bl ? 1 : 0) : long.Parse(s.Trim(), CultureInfo.InvariantCulture))
                   : v is double d ? (long)d : (long)v;
            return t.Name == "bit" ? (l != 0 ? 1L : 0L) : l;
        }
        // Decimal and money parameters become doubles with no rounding to the declared scale; SQL
        // Server keeps an exact decimal rounded to that scale, so 1.005 passed as decimal(10,2)
        // stays about 1.005 here but is 1.01 there.
        if (t.IsNumeric) return v is string s2 ? double.Parse(s2.Trim(), CultureInfo.InvariantCulture) : Convert.ToDouble(v);
        if (t.IsDate) return v is string s3 ? Types.DateText(Types.ParseDate(s3)) : v;
        if (t.IsText)
        {
            string s = v is byte[]? Convert.ToHexString((byte[])v) : TSql.Invariant(v);
            if (t.Length is int n && !t.Max)
            {
                if (s.Length > n) s = s.Substring(0, n);
                if (t.Name is "char" or "nchar") s = s.PadRight(n);
            }
            return s;
        }
        return v;
    }
}

static class Types
{
    /// <summary>
    /// Milliseconds are kept as given, while SQL Server's datetime rounds them to .000, .003 or
    /// .007, so 12:00:00.001 comes back as 12:00:00.000 there.
    /// </summary>
    public static string DateText(DateTime d) => d.ToString(d.Millisecond == 0 ? "yyyy-MM-dd HH:mm:ss" : "yyyy-MM-dd HH:mm:ss.fff", CultureInfo.InvariantCulture);

    public static DateTime ParseDate(string s)
    {
        if (DateTime.TryParse(s.Trim(), CultureInfo.InvariantCulture, DateTimeStyles.AllowWhiteSpaces, out var d)) return d;
        throw new StandInError(241, "Conversion failed when converting date and/or time from character string.");
    }

    /// <summary>The column's wire type: from the declared type of a table column, else from the values.</summary>
    public static Column Describe(string name, string decl, List<object[]> rows, int i)
    {
        var c = new Column { Name = name, Kind = Kind.Text };
        var ts = TypeSpec.Parse(decl);
        if (ts != null && (ts.IsInt || ts.IsText || ts.IsDate || ts.IsNumeric || ts.Name is "bit" or "varbinary" or "binary" or "image" or "blob"))
        {
            if (ts.IsInt) { c.Kind = Kind.Int; c.Size = ts.Name == "bigint" ? 8 : ts.Name == "smallint" ? 2 : ts.Name == "tinyint" ? 1 : 4; }
            else if (ts.Name == "bit") c.Kind = Kind.Bit;
            else if (ts.IsDate) c.Kind = Kind.DateTime;
            else if (ts.Name is "float" or "real") c.Kind = Kind.Float;
            else if (ts.IsNumeric)
            {
                c.Kind = Kind.Decimal;
                (c.Precision, c.Scale) = ts.Name == "money" ? (19, 4) : (ts.Length ?? 18, ts.Scale ?? 0);
            }
            else if (ts.IsText) { if (ts.Name is "char" or "nchar" && ts.Length != null) c.Pad = ts.Length.Value; }
            else c.Kind = Kind.Binary;
        }
        else
        {
            // A column with no declared type, such as an expression, is typed from the values it
            // returned: all integers give int, or bigint when one is out of int range, integers
            // mixed with reals give float, and no non-null value leaves text, where SQL Server
            // types it from the expression.
            var kinds = rows.Select(r => r[i]).Where(v => v != null).Select(v => v.GetType()).Distinct().ToList();
            if (kinds.Count == 1 && kinds[0] == typeof(long))
            {
                c.Kind = Kind.Int;
                if (rows.Any(r => r[i] is long l && (l > int.MaxValue || l < int.MinValue))) c.Size = 8;
            }
            else if (kinds.Count > 0 && kinds.All(k => k == typeof(long) || k == typeof(double))) c.Kind = Kind.Float;
            else if (kinds.Count == 1 && kinds[0] == typeof(byte[])) c.Kind = Kind.Binary;
        }
        if (c.Kind == Kind.Text) c.Max = rows.Any(r => r[i] is string s && s.Length > 4000);
        if (c.Kind == Kind.Binary) c.Max = rows.Any(r => r[i] is byte[] b && b.Length > 8000);
        return c;
    }

    public static object ToColumn(object v, Column c)
    {
        if (v == null) return null;
        var inv = CultureInfo.InvariantCulture;
        switch (c.Kind)
        {
            case Kind.Int: return v is long ? v : v is double d ? (long)d : long.Parse(((string)v).Trim(), inv);
            case Kind.Bit: return v is string s ? s.Trim() is "1" or "True" or "true" : Convert.ToDouble(v) != 0;
            case Kind.DateTime: return v is string ds ? ParseDate(ds) : throw new StandInError(241, "Conversion failed when converting date and/or time.");
            case Kind.Decimal: return v is string ns ? decimal.Parse(ns.Trim(), NumberStyles.Float, inv) : Convert.ToDecimal(v);
            case Kind.Float: return v is string fs ? double.Parse(fs.Trim(), inv) : Convert.ToDouble(v);
            case Kind.Binary: return v is byte[] ? v : System.Text.Encoding.UTF8.GetBytes(TSql.Invariant(v));
            default:
                string t = v is byte[] b ? System.Text.Encoding.UTF8.GetString(b) : TSql.Invariant(v);
                return c.Pad > 0 ? t.PadRight(c.Pad) : t;
        }
    }
}
