// Stands in for SQL Server: stored procedures kept from their CREATE PROCEDURE text and run with their parameters bound.
using System.Globalization;

namespace SqlServerStandIn;

partial class Engine
{
    class Param
    {
        public string Name;
        public TypeSpec Type;
        public bool HasDefault;
        public object Default;
    }

    static string ProcName(string name)
    {
        var t = TSql.Lex(name);
        // Only the last part of a dotted name is kept, so schema and database prefixes are
        // ignored, where SQL Server uses them to pick the object.
        return t.Count == 0 ? name : t[^1].Text;
    }

    /// <summary>@name type [= default] [OUTPUT], ... (optionally in parentheses), up to AS or the end.</summary>
    static List<Param> ParseParams(List<Tok> t)
    {
        var list = new List<Param>();
        int i = 0;
        while (i < t.Count && !t[i].Is("AS"))
        {
            if (t[i].Kind != TK.Var) { i++; continue; }
            var p = new Param { Name = t[i++].Text };
            if (i < t.Count && t[i].Is("AS")) i++;
            p.Type = TypeSpec.Read(t, ref i);
            if (i < t.Count && t[i].IsSym("="))
            {
                p.HasDefault = true;
                bool neg = t[++i].IsSym("-");
                if (neg) i++;
                p.Default = Literal(t[i++]);
                if (neg) p.Default = p.Default is long l ? -l : -(double)p.Default;
                p.Default = Coerce(p.Default, p.Type);
            }
            list.Add(p);
        }
        return list;
    }

    static object Literal(Tok k) => k.Kind switch
    {
        TK.Str => k.Text,
        TK.Num when long.TryParse(k.Text, NumberStyles.Integer, CultureInfo.InvariantCulture, out var l) => l,
        TK.Num => double.Parse(k.Text, CultureInfo.InvariantCulture),
        _ when k.Is("NULL") => null,
        _ => throw new StandInError(102, "Incorrect syntax near '" + k.Text + "'."),
    };

    void StoreProcedure(List<Tok> st, bool alter)
    {
        int nameEnd = 2;
        while (nameEnd + 1 < st.Count && st[nameEnd + 1].IsSym(".")) nameEnd += 2;
        string name = st[nameEnd].Text;
        int asAt = st.FindIndex(nameEnd + 1, k => k.Is("AS"));
        // AS inside the parameter list would only be `@p AS type`, which comes right after a variable.
        while (asAt > 0 && st[asAt - 1].Kind == TK.Var) asAt = st.FindIndex(asAt + 1, k => k.Is("AS"));
        var vars = new Dictionary<string, object>
        {
            ["@n"] = name,
            ["@p"] = TSql.Render(st.GetRange(nameEnd + 1, asAt - nameEnd - 1)),
            ["@b"] = TSql.Render(st.Skip(asAt + 1)),
        };
        // The text is stored unchecked; ALTER of an unknown name creates it, and CREATE of a name
        // already stored fails on the table key with 2627 rather than SQL Server's 2714.
        Run((alter ? "INSERT OR REPLACE" : "INSERT") + " INTO StandInProcedure (Name, Params, Body) VALUES (@n, @p, @b)", vars, 0);
    }

    /// <summary>EXEC name arg, ... or EXEC name @p = arg, ...: the procedure's statements, then its end.</summary>
    void ExecText(Client s, List<Tok> st, Dictionary<string, object> vars, List<Outcome> outs)
    {
        int i = 1;
        if (i + 1 < st.Count && st[i].Kind == TK.Var && st[i + 1].IsSym("=")) i += 2;   // EXEC @ret = name
        int nameEnd = i;
        while (nameEnd + 2 < st.Count && st[nameEnd + 1].IsSym(".")) nameEnd += 2;
        var args = new List<KeyValuePair<string, object>>();
        if (nameEnd + 1 < st.Count)
            foreach (var a in TSql.Args(st, nameEnd, st.Count))
            {
                // OUTPUT is dropped, so the procedure's value never comes back to the caller's
                // variable as it would in SQL Server.
                a.RemoveAll(k => k.Is("OUTPUT", "OUT"));
                string n = null;
                if (a.Count > 2 && a[0].Kind == TK.Var && a[1].IsSym("=")) { n = a[0].Text; a.RemoveRange(0, 2); }
                if (a.Count == 1 && a[0].Is("DEFAULT")) continue;
                object v;
                if (a[0].Kind == TK.Var)
                {
                    if (!vars.TryGetValue(a[0].Text, out v)) throw new StandInError(137, "Must declare the scalar variable \"" + a[0].Text + "\".");
                }
                else if (a[0].IsSym("-")) { v = Literal(a[1]); v = v is long l ? -l : -(double)v; }
                else v = Literal(a[0]);
                args.Add(new KeyValuePair<string, object>(n, v));
            }
        var inner = Call(s, st[nameEnd].Text, args);
        outs.AddRange(inner);
        if (inner.Count == 0 || inner[^1].Error == null) outs.Add(new Outcome { ProcEnd = true });
    }

    /// <summary>Runs a stored procedure: arguments by position or by name, checked against its declaration.</summary>
    List<Outcome> Call(Client s, string name, List<KeyValuePair<string, object>> args)
    {
        var rs = Run("SELECT Params, Body FROM StandInProcedure WHERE Name = @n", new Dictionary<string, object> { ["@n"] = name }, 0).Result;
        if (rs.Rows.Count == 0)
            return new List<Outcome> { new Outcome { Error = "Could not find stored procedure '" + name + "'.", ErrorNo = 2812, InProc = true } };
        var decl = ParseParams(TSql.Lex((string)rs.Rows[0][0]));
        var vars = new Dictionary<string, object>();
        for (int i = 0; i < args.Count; i++)
        {
            var p = args[i].Key == null ? (i < decl.Count ? decl[i] : null) : decl.Find(d => d.Name == args[i].Key);
            if (p == null)
                return new List<Outcome> { new Outcome { Error = (args[i].Key ?? "Parameter " + (i + 1)) + " is not a parameter for procedure " + name + ".", ErrorNo = 8145, InProc = true, Proc = name } };
            vars[p.Name] = Coerce(args[i].Value, p.Type);
        }
        foreach (var p in decl.Where(p => !vars.ContainsKey(p.Name)))
        {
            if (!p.HasDefault)
                return new List<Outcome> { new Outcome { Error = "Procedure or function '" + name + "' expects parameter '" + p.Name + "', which was not supplied.", ErrorNo = 201, InProc = true, Proc = name } };
            vars[p.Name] = p.Default;
        }
        return Exec(s, (string)rs.Rows[0][1], vars, true, name);
    }
}
