// Stands in for Microsoft SQL Server: a TDS endpoint that runs T-SQL on SQLite. This file: running statements, procedures and DDL.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text.RegularExpressions;
using Mono.Data.Sqlite;

namespace SqlServerStandIn
{
    /// <summary>
    /// Runs parsed T-SQL batches for a session by walking blocks, IF and WHILE nodes and passing
    /// each plain statement to Statement, which dispatches on its first keyword. Expressions are
    /// evaluated by wrapping them in a SELECT, and conditions in a CASE inside that SELECT. Both
    /// run on SQLite with the session's variables bound as parameters. Data statements are
    /// rewritten for SQLite, and their rows or counts go back through the TDS writer, followed by a
    /// DONE token. A procedure call swaps in a fresh variable table and restores the caller's state
    /// afterward, and SQLite errors are turned into SQL Server error numbers and messages.
    /// </summary>
    class Var { public object Value = DBNull.Value; public ColType Type; }

    partial class Session
    {
        int doneTok = 0xFD;
        public bool NoCount, FmtOnly;
        bool returning; int returnStatus;
        long rowCount; int LastError;
        Dictionary<string, Var> vars = new Dictionary<string, Var>(StringComparer.OrdinalIgnoreCase);
        string procName;
        public string Target; // the table a rewritten INSERT/UPDATE/DELETE writes to

        void Exec(List<Node> nodes)
        {
            foreach (var n in nodes) { if (returning) return; ExecNode(n); }
        }

        void ExecNode(Node n)
        {
            var b = n as Block;
            if (b != null) { Exec(b.Body); return; }
            var f = n as IfNode;
            if (f != null)
            {
                // In this stub a WHILE loop raises error 50000 once it passes a million
                // iterations, whereas SQL Server sets no such limit.
                if (f.Loop) { for (int i = 0; !returning && EvalBool(f.Cond); i++) { if (i > 1000000) throw new SqlError(50000, "WHILE loop did not end."); ExecNode(f.Then); } }
                else if (EvalBool(f.Cond)) ExecNode(f.Then);
                else if (f.Else != null) ExecNode(f.Else);
                return;
            }
            try { Statement(((Stmt)n).Toks); }
            catch (SqlError e) when (!e.Fatal) { Error(e, procName); StmtDone(0, 0, true); }
        }

        void StmtDone(int curCmd, long count, bool error = false)
        {
            int st = TdsWriter.More | (error ? TdsWriter.Error : 0) | (!error && !NoCount && curCmd != 0 ? TdsWriter.Count : 0);
            W.Done(doneTok, st, curCmd, count);
        }

        void Statement(List<Tok> t)
        {
            string kw = t[0].U, k1 = t.Count > 1 ? t[1].U : null;
            switch (kw)
            {
                case "SELECT": case "INSERT": case "UPDATE": case "DELETE": case "WITH": case "TRUNCATE": RunSql(t); return;
                case "DECLARE": Declare(t); return;
                case "SET":
                    if (t[1].K == K.Var)
                    {
                        var e = t.GetRange(3, t.Count - 3);
                        if (!t[2].Is("=")) { e = t.GetRange(4, t.Count - 4); e.Insert(0, new Tok(K.Op, "(")); e.Add(new Tok(K.Op, ")")); e.InsertRange(0, t.GetRange(1, 2)); } // SET @x += 1
                        SetVar(t[1].S, Eval(e));
                        return;
                    }
                    bool on = t[t.Count - 1].U == "ON";
                    // Only NOCOUNT and FMTONLY take effect here, and other SET options are
                    // accepted and ignored, whereas SQL Server applies them (XACT_ABORT, for
                    // example, changes how errors end a transaction).
                    if (k1 == "NOCOUNT") NoCount = on; else if (k1 == "FMTONLY") FmtOnly = on;
                    return;
                case "EXEC": case "EXECUTE": ExecStmt(t); return;
                case "BEGIN": BeginTran(); return;
                case "COMMIT": CommitTran(); return;
                case "ROLLBACK": RollbackTran(); return;
                case "SAVE": Sql("SAVEPOINT \"" + t[t.Count - 1].S + "\""); return;
                case "RETURN": returnStatus = t.Count > 1 ? Convert.ToInt32(Eval(t.GetRange(1, t.Count - 1))) : 0; returning = true; return;
                case "PRINT": W.Message(false, 0, 1, 0, Convert.ToString(Eval(t.GetRange(1, t.Count - 1))), procName ?? "", 1); return;
                case "RAISERROR": case "THROW": Raise(t); return;
                // These four statements do nothing in this stub, whereas SQL Server switches the
                // current database or changes permissions.
                case "USE": case "GRANT": case "DENY": case "REVOKE": return;
                case "CREATE": case "ALTER": case "DROP": Ddl(t); return;
                default: throw new SqlError(102, "Incorrect syntax near '" + t[0].S + "'.");
            }
        }

        public Tok SystemVar(string name)
        {
            switch (name)
            {
                case "@@ROWCOUNT": return new Tok(K.Num, rowCount.ToString());
                case "@@TRANCOUNT": return new Tok(K.Num, TranCount.ToString());
                case "@@ERROR": return new Tok(K.Num, LastError.ToString());
                case "@@IDENTITY": return new Tok(K.Word, "last_insert_rowid()");
                // @@SPID, @@SERVERNAME and @@VERSION give fixed values here, whereas SQL Server
                // reports the current session's id and the instance's own name and version.
                case "@@SPID": return new Tok(K.Num, "51");
                case "@@SERVERNAME": return new Tok(K.Str, "SQLSTANDIN");
                case "@@VERSION": return new Tok(K.Str, "Microsoft SQL Server stand-in on SQLite");
                default: throw new SqlError(137, "Must declare the scalar variable \"" + name + "\".");
            }
        }

        public bool IsStringVar(string name) { Var v; return vars.TryGetValue(name, out v) && v.Type != null && v.Type.IsText; }

        SqliteCommand Cmd(string sql, IEnumerable<Tok> src)
        {
            var c = Db.CreateCommand(); c.CommandText = sql;
            foreach (var name in src.Where(x => x.K == K.Var && !x.S.StartsWith("@@")).Select(x => x.S).Distinct())
            {
                Var v;
                if (!vars.TryGetValue(name, out v)) throw new SqlError(137, "Must declare the scalar variable \"" + name + "\".");
                c.Parameters.Add(new SqliteParameter(name, v.Value ?? DBNull.Value));
            }
            return c;
        }

        object Eval(List<Tok> expr)
        {
            var sel = new List<Tok> { new Tok(K.Word, "SELECT") }; sel.AddRange(expr);
            using (var c = Cmd(TSql.Rewrite(sel, this), expr))
                try { var v = c.ExecuteScalar(); return v ?? DBNull.Value; }
                catch (SqliteException e) { throw MapError(e, null, null); }
        }

        bool EvalBool(List<Tok> cond)
        {
            var e = new List<Tok> { new Tok(K.Word, "CASE"), new Tok(K.Word, "WHEN") }; e.AddRange(cond);
            e.AddRange(new[] { new Tok(K.Word, "THEN"), new Tok(K.Num, "1"), new Tok(K.Word, "ELSE"), new Tok(K.Num, "0"), new Tok(K.Word, "END") });
            return Convert.ToInt64(Eval(e)) == 1;
        }

        void SetVar(string name, object v)
        {
            Var x;
            if (!vars.TryGetValue(name, out x)) throw new SqlError(137, "Must declare the scalar variable \"" + name + "\".");
            x.Value = v ?? DBNull.Value;
        }

        static List<List<Tok>> SplitCommas(List<Tok> t, int from, int to)
        {
            var r = new List<List<Tok>>(); var cur = new List<Tok>(); int d = 0;
            for (int i = from; i < to; i++)
            {
                if (t[i].Is("(")) d++; else if (t[i].Is(")")) d--;
                if (d == 0 && t[i].Is(",")) { r.Add(cur); cur = new List<Tok>(); } else cur.Add(t[i]);
            }
            if (cur.Count > 0) r.Add(cur);
            return r;
        }

        void Declare(List<Tok> t)
        {
            foreach (var item in SplitCommas(t, 1, t.Count))
            {
                int eq = item.FindIndex(x => x.Is("=")), s = item.Count > 1 && item[1].U == "AS" ? 2 : 1;
                var type = item.GetRange(s, (eq < 0 ? item.Count : eq) - s);
                // Table variables raise error 102 here, whereas SQL Server accepts DECLARE @t
                // TABLE (...).
                if (type.Count > 0 && type[0].U == "TABLE") throw new SqlError(102, "Table variables are not supported by the stand-in.");
                vars[item[0].S] = new Var { Type = ColType.FromDecl(TSql.Join(type)) };
                if (eq > 0) SetVar(item[0].S, Eval(item.GetRange(eq + 1, item.Count - eq - 1)));
            }
        }

        void Raise(List<Tok> t)
        {
            bool thr = t[0].U == "THROW"; int p = thr ? 1 : 2;
            var args = SplitCommas(t, p, thr ? t.Count : TSql.Close(t, 1)).Select(Eval).ToList();
            if (thr) throw new SqlError(Convert.ToInt32(args[0]), Convert.ToString(args[1]));
            string msg = Convert.ToString(args[0]); int k = 3;
            // Only %s, %d and %i are filled in, in order, from the arguments after message,
            // severity and state; for example, '%s failed %d' with 'load' and 3 gives "load failed
            // 3". SQL Server also formats %u, %o and %x and honours width and precision flags.
            msg = Regex.Replace(msg, "%[sdi]", m => k < args.Count ? Convert.ToString(args[k++]) : m.Value);
            int sev = Convert.ToInt32(args[1]);
            if (sev < 11) W.Message(false, 50000, 1, sev, msg, procName ?? "", 1);
            else Error(new SqlError(50000, msg) { Class = sev }, procName);
        }

        // SELECT / INSERT / UPDATE / DELETE: rewritten for SQLite, run on the data, results and counts sent back.
        void RunSql(List<Tok> t)
        {
            string kw = t[0].U;
            if (FmtOnly && kw != "SELECT") return;
            if (kw == "SELECT" && t.Count > 2 && t[1].K == K.Var && t[2].Is("=")) { AssignSelect(t); return; }
            Target = null;
            var rt = TSql.RewriteToks(t, this);
            string verb = rt[0].U == "WITH" ? (rt.FirstOrDefault(x => x.U == "INSERT" || x.U == "UPDATE" || x.U == "DELETE")?.U ?? "SELECT") : rt[0].U;
            int cmd = verb == "INSERT" ? TdsWriter.CmdInsert : verb == "UPDATE" ? TdsWriter.CmdUpdate : verb == "DELETE" ? TdsWriter.CmdDelete : TdsWriter.CmdSelect;
            bool query = verb == "SELECT" || rt.Any(x => x.U == "RETURNING");
            using (var c = Cmd(TSql.Join(rt), t))
            {
                try
                {
                    if (query)
                    {
                        int n = Result(c);
                        rowCount = n; StmtDone(cmd, n);
                    }
                    else { int n = c.ExecuteNonQuery(); rowCount = n; StmtDone(cmd, n); }
                    LastError = 0;
                }
                catch (SqliteException e) { throw MapError(e, verb, c); }
            }
        }

        void AssignSelect(List<Tok> t)
        {
            int d = 0, end = 1;
            for (; end < t.Count; end++)
            {
                if (t[end].Is("(")) d++; else if (t[end].Is(")")) d--;
                if (d == 0 && (t[end].U == "FROM" || t[end].U == "WHERE" || t[end].U == "ORDER")) break;
            }
            var names = new List<string>(); var sel = new List<Tok> { t[0] };
            foreach (var item in SplitCommas(t, 1, end))
            {
                if (sel.Count > 1) sel.Add(new Tok(K.Op, ","));
                names.Add(item[0].S); sel.AddRange(item.Skip(2));
            }
            sel.AddRange(t.Skip(end));
            using (var c = Cmd(TSql.Rewrite(sel, this), t))
            using (var r = c.ExecuteReader())
            {
                rowCount = 0;
                while (r.Read()) { rowCount++; for (int i = 0; i < names.Count; i++) SetVar(names[i], r.IsDBNull(i) ? DBNull.Value : Raw(r, i)); }
            }
        }

        static object Raw(SqliteDataReader r, int i)
        {
            try
            {
                var v = r.GetValue(i);
                if (v is bool) return (bool)v ? 1L : 0L;
                if (v is DateTime || v is Guid || v is decimal) return ToDb(v);
                return v;
            }
            catch (Exception e) when (e is FormatException || e is InvalidCastException || e is OverflowException) { return r.GetString(i); }
        }

        static readonly Regex GuidRx = new Regex(@"^[0-9a-fA-F]{8}-[0-9a-fA-F]{4}-[0-9a-fA-F]{4}-[0-9a-fA-F]{4}-[0-9a-fA-F]{12}$");
        static readonly Regex DateRx = new Regex(@"^\d{4}-\d\d-\d\d( \d\d:\d\d(:\d\d(\.\d+)?)?)?$");

        // Reads the whole result; column types come from the declared types (through views too), else from the values.
        int Result(SqliteCommand c)
        {
            var names = new List<string>(); var types = new List<ColType>(); var rows = new List<object[]>();
            using (var r = c.ExecuteReader())
            {
                for (int i = 0; i < r.FieldCount; i++)
                {
                    string decl = r.GetDataTypeName(i), name = r.GetName(i);
                    types.Add(ColType.FromDecl(decl));
                    names.Add(types[i] == null && Regex.IsMatch(name, @"[()]|^'.*'$|^[\d.]+$") ? "" : name); // no name for unnamed expressions
                }
                while (r.Read())
                {
                    var row = new object[r.FieldCount];
                    for (int i = 0; i < row.Length; i++) row[i] = r.IsDBNull(i) ? null : Raw(r, i);
                    rows.Add(row);
                }
            }
            for (int i = 0; i < types.Count; i++)
            {
                var vals = rows.Select(x => x[i]).Where(x => x != null).ToList();
                if (types[i] == null)
                {
                    if (vals.Count == 0) types[i] = ColType.NVarChar;
                    else if (vals.All(x => x is long)) types[i] = vals.All(x => (long)x >= int.MinValue && (long)x <= int.MaxValue) ? ColType.Int : ColType.BigInt;
                    else if (vals.All(x => x is long || x is double)) types[i] = ColType.Float;
                    else if (vals.All(x => x is byte[])) types[i] = ColType.VarBinMax;
                    else if (vals.All(x => x is string && GuidRx.IsMatch((string)x))) types[i] = ColType.Guid;
                    else if (vals.All(x => x is string && DateRx.IsMatch((string)x))) types[i] = ColType.DateTime;
                    else types[i] = ColType.NVarChar;
                }
                if (types[i].Len != 0xFFFF && (types[i].IsText || types[i].Tds == T.VarBinary)
                    && vals.Any(x => (x is byte[] ? ((byte[])x).Length : TdsWriter.Str(x).Length * 2) > 8000))
                    types[i] = new ColType(types[i].Tds, 0xFFFF);
            }
            W.ColMetadata(names, types);
            if (!FmtOnly)
                foreach (var row in rows) { W.Byte(0xD1); for (int i = 0; i < row.Length; i++) W.Value(types[i], row[i]); }
            return FmtOnly ? 0 : rows.Count;
        }

        // EXEC [@r =] proc [@p =] value [OUTPUT], ...  or EXEC ('sql')
        void ExecStmt(List<Tok> t)
        {
            int i = 1; string retVar = null;
            if (t[1].Is("(")) { Batchlet(Convert.ToString(Eval(t.GetRange(1, t.Count - 1)))); return; }
            if (t[1].K == K.Var && t[2].Is("=")) { retVar = t[1].S; i = 3; }
            string name = null;
            for (; i < t.Count && (t[i].IsName || t[i].Is(".")); i++) if (t[i].IsName) name = t[i].S;
            var args = new List<Param>();
            foreach (var arg in SplitCommas(t, i, t.Count))
            {
                var p = new Param(); var item = arg;
                if (item.Count > 2 && item[0].K == K.Var && item[1].Is("=")) { p.Name = item[0].S; item = item.Skip(2).ToList(); }
                if (item.Last().U == "OUTPUT" || item.Last().U == "OUT") { p.Output = true; item = item.Take(item.Count - 1).ToList(); }
                if (item.Count == 1 && item[0].U == "DEFAULT") continue;
                p.Expr = item; p.Value = Eval(item);
                Var v; p.Type = item.Count == 1 && item[0].K == K.Var && vars.TryGetValue(item[0].S, out v) ? v.Type : null;
                args.Add(p);
            }
            int st = CallProc(name, args);
            foreach (var p in args.Where(a => a.Output && a.Expr.Count == 1 && a.Expr[0].K == K.Var)) SetVar(p.Expr[0].S, p.Value);
            if (retVar != null) SetVar(retVar, (long)st);
        }

        void Batchlet(string sql)
        {
            var saved = vars; vars = new Dictionary<string, Var>(StringComparer.OrdinalIgnoreCase);
            try { Exec(TSql.Parse(TSql.Tokenize(sql))); } finally { vars = saved; }
        }

        // Runs a stored procedure (or sp_executesql / sp_tablecollations_100) with its parameters bound.
        int CallProc(string name, List<Param> args)
        {
            name = name.Split('.').Last().Trim('[', ']');
            var saved = vars; var savedProc = procName; bool savedNoCount = NoCount; int savedDone = doneTok;
            vars = new Dictionary<string, Var>(StringComparer.OrdinalIgnoreCase);
            doneTok = 0xFF;
            try
            {
                if (name.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase))
                {
                    // The parameter-definition string (the second argument) is never read here;
                    // each named argument becomes a variable that keeps the caller's value and
                    // type, whereas SQL Server converts the values to the types declared in that
                    // string.
                    foreach (var a in args.Skip(2)) vars[a.Name] = new Var { Value = a.Value, Type = a.Type };
                    Exec(TSql.Parse(TSql.Tokenize(Convert.ToString(args[0].Value))));
                    foreach (var a in args.Skip(2).Where(x => x.Output)) a.Value = vars[a.Name].Value;
                    return 0;
                }
                if (name.StartsWith("sp_tablecollations", StringComparison.OrdinalIgnoreCase)) { TableCollations(Convert.ToString(args[0].Value)); return 0; }
                // sp_addrolemember returns 0 without doing anything here, whereas SQL Server adds
                // the user to the role.
                if (name.Equals("sp_addrolemember", StringComparison.OrdinalIgnoreCase)) return 0;
                Proc p;
                lock (Cat.Lock) Cat.Procs.TryGetValue(name, out p);
                if (p == null) throw new SqlError(2812, "Could not find stored procedure '" + name + "'.");
                procName = p.Name;
                var unknown = args.FirstOrDefault(a => a.Name != null && !p.Params.Any(x => x.Name.Equals(a.Name, StringComparison.OrdinalIgnoreCase)));
                if (unknown != null) throw new SqlError(8145, unknown.Name + " is not a parameter for procedure " + p.Name + ".");
                for (int i = 0; i < p.Params.Count; i++)
                {
                    var pp = p.Params[i];
                    var a = args.FirstOrDefault(x => pp.Name.Equals(x.Name, StringComparison.OrdinalIgnoreCase)) ?? (i < args.Count && args[i].Name == null ? args[i] : null);
                    object v;
                    if (a != null) v = a.Value;
                    else if (pp.Default != null) v = Eval(pp.Default);
                    else throw new SqlError(201, "Procedure or function '" + p.Name + "' expects parameter '" + pp.Name + "', which was not supplied.");
                    vars[pp.Name] = new Var { Value = v, Type = pp.Type };
                }
                returnStatus = 0;
                Exec(p.Body);
                for (int i = 0; i < p.Params.Count; i++)
                {
                    var pp = p.Params[i];
                    var a = args.FirstOrDefault(x => pp.Name.Equals(x.Name, StringComparison.OrdinalIgnoreCase)) ?? (i < args.Count && args[i].Name == null ? args[i] : null);
                    if (a != null && a.Output) a.Value = vars[pp.Name].Value;
                }
                return returnStatus;
            }
            finally { vars = saved; procName = savedProc; NoCount = savedNoCount; doneTok = savedDone; returning = false; }
        }

        // sp_tablecollations_100 N'schema.[table]': one row per column, in column order (SqlBulkCopy reads it).
        void TableCollations(string arg)
        {
            string table = arg.Split('.').Last().Trim('[', ']', ' ');
            var names = new List<string> { "colid", "name", "tds_collation", "collation_name" };
            var types = new List<ColType> { ColType.Int, new ColType(T.NVarChar, 256), new ColType(T.VarBinary, 5), new ColType(T.NVarChar, 256) };
            var rows = new List<object[]>();
            using (var c = Db.CreateCommand())
            {
                c.CommandText = "PRAGMA table_info(\"" + table + "\")";
                using (var r = c.ExecuteReader())
                    while (r.Read())
                    {
                        var ct = ColType.FromDecl(r.GetString(2));
                        bool text = ct != null && ct.IsText;
                        rows.Add(new object[] { r.GetInt64(0) + 1, r.GetString(1), text ? T.Collation : null, text ? "SQL_Latin1_General_CP1_CI_AS" : null });
                    }
            }
            if (rows.Count == 0) throw new SqlError(208, "Invalid object name '" + table + "'.");
            W.ColMetadata(names, types);
            foreach (var row in rows) { W.Byte(0xD1); for (int i = 0; i < 4; i++) W.Value(types[i], row[i]); }
            StmtDone(TdsWriter.CmdSelect, rows.Count);
        }

        // INSERT/UPDATE/DELETE through a single-table view go to its base table (views in SQLite are read-only).
        public void RouteViewWrite(List<Tok> t)
        {
            string verb = t[0].U; int idx = verb == "UPDATE" ? 1 : 2;
            if ((verb != "INSERT" && verb != "UPDATE" && verb != "DELETE") || idx >= t.Count) return;
            for (int hop = 0; hop < 8; hop++)
            {
                string name = t[idx].S; Target = name; ViewRoute v;
                lock (Cat.Lock) { if (!Cat.Views.TryGetValue(name, out v)) return; }
                if (v == null) throw new SqlError(4405, "View or function '" + name + "' is not updatable because the modification affects multiple base tables.");
                t[idx] = new Tok(K.Ident, v.Base);
                for (int j = idx + 1; j < t.Count; j++)
                {
                    string m;
                    if (t[j].IsName && t[j].S.Equals(name, StringComparison.OrdinalIgnoreCase) && j + 1 < t.Count && t[j + 1].Is(".")) t[j] = new Tok(K.Ident, v.Base);
                    else if (t[j].IsName && !t[j - 1].Is(".") && !(j + 1 < t.Count && t[j + 1].Is("(")) && v.Map.TryGetValue(t[j].S, out m)) t[j] = new Tok(K.Ident, m);
                }
                if (v.Where != null && verb != "INSERT")
                {
                    int ret = t.FindIndex(x => x.U == "RETURNING"); if (ret < 0) ret = t.Count;
                    int w = t.FindIndex(x => x.U == "WHERE");
                    var add = new List<Tok>();
                    if (w < 0 || w > ret) add.Add(new Tok(K.Word, "WHERE")); else { t.Insert(w + 1, new Tok(K.Op, "(")); ret++; add.Add(new Tok(K.Op, ")")); add.Add(new Tok(K.Word, "AND")); }
                    add.Add(new Tok(K.Op, "(")); add.AddRange(v.Where); add.Add(new Tok(K.Op, ")"));
                    t.InsertRange(ret, add);
                }
                Target = v.Base;
            }
        }

        // SQLite errors become SQL Server's numbers and messages.
        SqlError MapError(SqliteException e, string verb, SqliteCommand c)
        {
            string m = e.Message; int nl = m.IndexOf('\n'); if (nl >= 0) m = m.Substring(nl + 1).Trim();
            verb = verb ?? "INSERT"; string db = Database, tbl;
            Match x;
            if ((x = Regex.Match(m, @"NOT NULL constraint failed: (\w+)\.(\w+)")).Success)
                return new SqlError(515, "Cannot insert the value NULL into column '" + x.Groups[2].Value + "', table '" + db + ".dbo." + x.Groups[1].Value + "'; column does not allow nulls. " + verb + " fails.", false);
            if ((x = Regex.Match(m, @"UNIQUE constraint failed: (\w+)\.(.*)")).Success)
            {
                tbl = x.Groups[1].Value;
                var cols = x.Groups[2].Value.Split(',').Select(s => s.Trim().Substring(s.Trim().IndexOf('.') + 1));
                var k = Cat.Find(tbl, null, cols);
                if (k != null && k.Kind == "IX")
                    return new SqlError(2601, "Cannot insert duplicate key row in object 'dbo." + tbl + "' with unique index '" + k.Name + "'.", false);
                bool pk = k != null ? k.Kind == "PK" : false;
                return new SqlError(2627, "Violation of " + (pk ? "PRIMARY KEY" : "UNIQUE KEY") + " constraint '" + (k?.Name ?? "UQ__" + tbl) + "'. Cannot insert duplicate key in object 'dbo." + tbl + "'.", false);
            }
            if ((x = Regex.Match(m, @"CHECK constraint failed: (\w+)")).Success)
                return new SqlError(547, "The " + verb + " statement conflicted with the CHECK constraint \"" + x.Groups[1].Value + "\". The conflict occurred in database \"" + db + "\", table \"dbo." + Target + "\".", false);
            if (m.Contains("FOREIGN KEY constraint failed")) return ForeignKeyError(verb, c);
            if ((x = Regex.Match(m, @"no such table: (?:main\.)?(\S+)")).Success) return new SqlError(208, "Invalid object name '" + x.Groups[1].Value + "'.");
            if ((x = Regex.Match(m, @"no such column: (\S+)")).Success) return new SqlError(207, "Invalid column name '" + x.Groups[1].Value.Split('.').Last() + "'.");
            if ((x = Regex.Match(m, "near \"(.*)\": syntax error")).Success) return new SqlError(102, "Incorrect syntax near '" + x.Groups[1].Value + "'.");
            if ((x = Regex.Match(m, @"(?:table|view) (\S+) already exists")).Success) return new SqlError(2714, "There is already an object named '" + x.Groups[1].Value + "' in the database.");
            return new SqlError(50000, m);
        }

        // SQLite does not name the failed foreign key: run the statement again with deferred checks, ask foreign_key_check, undo.
        SqlError ForeignKeyError(string verb, SqliteCommand c)
        {
            string child = null, parent = null; long fkid = -1;
            if (c != null)
            {
                Sql("SAVEPOINT fkcheck");
                try
                {
                    Sql("PRAGMA defer_foreign_keys=ON");
                    c.ExecuteNonQuery();
                    using (var q = Db.CreateCommand())
                    {
                        q.CommandText = "PRAGMA foreign_key_check";
                        using (var r = q.ExecuteReader()) if (r.Read()) { child = r.GetString(0); parent = r.GetString(2); fkid = r.GetInt64(3); }
                    }
                }
                finally { Sql("ROLLBACK TO fkcheck"); Sql("RELEASE fkcheck"); Sql("PRAGMA defer_foreign_keys=OFF"); }
            }
            string from = "?", to = "?";
            if (child != null)
                using (var q = Db.CreateCommand())
                {
                    q.CommandText = "PRAGMA foreign_key_list(\"" + child + "\")";
                    using (var r = q.ExecuteReader()) while (r.Read()) if (r.GetInt64(0) == fkid) { from = r.GetString(3); to = r.IsDBNull(4) ? "PrimKey" : r.GetString(4); }
                }
            var k = child == null ? null : Cat.Find(child, "FK", new[] { from });
            string name = k?.Name ?? "FK__" + child + "__" + from;
            bool own = child != null && child.Equals(Target, StringComparison.OrdinalIgnoreCase) && verb != "DELETE";
            return own
                ? new SqlError(547, "The " + verb + " statement conflicted with the FOREIGN KEY constraint \"" + name + "\". The conflict occurred in database \"" + Database + "\", table \"dbo." + parent + "\", column '" + to + "'.", false)
                : new SqlError(547, "The " + verb + " statement conflicted with the REFERENCE constraint \"" + name + "\". The conflict occurred in database \"" + Database + "\", table \"dbo." + child + "\", column '" + from + "'.", false);
        }
    }
}
