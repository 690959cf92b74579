// Stands in for Microsoft SQL Server: a TDS endpoint that runs T-SQL on SQLite. This file: CREATE / ALTER / DROP.
using System;
using System.Collections.Generic;
using System.Linq;

namespace SqlServerStandIn
{
    partial class Session
    {
        void Ddl(List<Tok> src)
        {
            string verb = src[0].U; int i = 1;
            if (src[1].U == "OR" && src[2].U == "ALTER") { verb = "ALTER"; i = 3; }
            string what = src[i].U;
            if (what == "UNIQUE") what = "INDEX";
            if (verb == "DROP" && (what == "PROCEDURE" || what == "PROC"))
            {
                lock (Cat.Lock) foreach (var n in src.Skip(i + 1).Where(x => x.IsName && x.U != "IF" && x.U != "EXISTS" && !x.S.Equals("dbo", StringComparison.OrdinalIgnoreCase))) Cat.Procs.Remove(n.S);
                return;
            }
            switch (what)
            {
                case "LOGIN": LoginDdl(verb, src); return;
                case "USER": case "ROLE": case "SCHEMA": return;
                case "PROCEDURE": case "PROC": if (verb != "DROP") { CreateProc(src, i + 1); return; } break;
                case "FUNCTION": case "TRIGGER": throw new SqlError(102, "CREATE " + what + " is not supported by the stand-in.");
            }
            var t = TSql.RewriteToks(src, this);
            if (verb == "CREATE" && what == "TABLE") { CreateTable(t); return; }
            if (what == "VIEW" && verb != "DROP") { CreateView(t, i + 1); return; }
            if (verb == "CREATE" && what == "INDEX")
            {
                int on = t.FindIndex(x => x.U == "ON"), open = t.FindIndex(on, x => x.Is("("));
                if (t[1].U == "UNIQUE")
                    lock (Cat.Lock) Cat.Constraints.Add(new Cons { Name = t[3].S, Kind = "IX", Table = t[on + 1].S, Cols = Cols(t, open) });
            }
            if (verb == "ALTER" && what == "TABLE")
            {
                if (t[3].U != "ADD" || (t.Count > 4 && (t[4].U == "CONSTRAINT" || t[4].U == "PRIMARY" || t[4].U == "FOREIGN")))
                    throw new SqlError(102, "The stand-in supports only ALTER TABLE ... ADD <column>; declare constraints in CREATE TABLE.");
                t.Insert(4, new Tok(K.Word, "COLUMN"));
                ColumnDef(t.GetRange(5, t.Count - 5), t[2].S, out var def);
                t = t.Take(5).Concat(def).ToList();
            }
            if (verb == "DROP") lock (Cat.Lock) { Cat.Views.Remove(t[t.Count - 1].S); Cat.Constraints.RemoveAll(c => c.Table.Equals(t[t.Count - 1].S, StringComparison.OrdinalIgnoreCase)); }
            using (var c = Db.CreateCommand())
            {
                c.CommandText = TSql.Join(t);
                try { c.ExecuteNonQuery(); } catch (Mono.Data.Sqlite.SqliteException e) { throw MapError(e, null, null); }
            }
        }

        static string[] Cols(List<Tok> t, int open)
        {
            return SplitCommas(t, open + 1, TSql.Close(t, open)).Select(x => x[0].S).ToArray();
        }

        // CREATE LOGIN [x] WITH PASSWORD = N'..' [MUST_CHANGE] [, ...];  ALTER LOGIN [x] WITH PASSWORD = N'new' [OLD_PASSWORD = N'old']
        void LoginDdl(string verb, List<Tok> t)
        {
            string name = t[2].S;
            int pw = t.FindIndex(x => x.U == "PASSWORD");
            string pwd = pw > 0 ? t[pw + 2].S : null;
            lock (Cat.Lock)
            {
                LoginRec rec;
                Cat.Logins.TryGetValue(name, out rec);
                if (verb == "DROP") { Cat.Logins.Remove(name); return; }
                if (verb == "CREATE")
                {
                    if (rec != null) throw new SqlError(15025, "The server principal '" + name + "' already exists.");
                    Cat.Logins[name] = new LoginRec { Name = name, Password = pwd, MustChange = t.Any(x => x.U == "MUST_CHANGE") };
                    return;
                }
                if (rec == null) throw new SqlError(15151, "Cannot alter the login '" + name + "', because it does not exist or you do not have permission.");
                int old = t.FindIndex(x => x.U == "OLD_PASSWORD");
                if (old > 0 && t[old + 2].S != rec.Password) throw new SqlError(15151, "Cannot alter the login '" + name + "', because it does not exist or you do not have permission.");
                if (pwd != null) { rec.Password = pwd; rec.MustChange = t.Any(x => x.U == "MUST_CHANGE"); }
            }
        }

        // CREATE TABLE: constraint names are kept in the catalog; T-SQL column syntax becomes SQLite's.
        void CreateTable(List<Tok> t)
        {
            string table = t[2].S; int open = 3, close = TSql.Close(t, open);
            var outp = new List<Tok>(t.Take(open + 1));
            foreach (var item in SplitCommas(t, open + 1, close))
            {
                if (outp.Count > open + 1) outp.Add(new Tok(K.Op, ","));
                string u = item[0].U;
                if (u == "CONSTRAINT" || u == "PRIMARY" || u == "UNIQUE" || u == "FOREIGN" || u == "CHECK")
                {
                    int k = u == "CONSTRAINT" ? 2 : 0; string name = u == "CONSTRAINT" ? item[1].S : null; string kind = item[k].U;
                    int po = item.FindIndex(k, x => x.Is("("));
                    var cons = new Cons { Table = table, Kind = kind == "PRIMARY" ? "PK" : kind == "UNIQUE" ? "UQ" : kind == "FOREIGN" ? "FK" : "CK", Cols = kind == "CHECK" ? new string[0] : Cols(item, po) };
                    if (cons.Kind == "FK") { int rf = item.FindIndex(x => x.U == "REFERENCES"); cons.RefTable = item[rf + 1].S; }
                    cons.Name = name ?? cons.Kind + "__" + table + "__" + string.Join("_", cons.Cols);
                    lock (Cat.Lock) Cat.Constraints.Add(cons);
                    outp.AddRange(item);
                }
                else { List<Tok> def; ColumnDef(item, table, out def); outp.AddRange(def); }
            }
            outp.Add(new Tok(K.Op, ")"));
            Sql(TSql.Join(outp));
        }

        // One column: case-insensitive collation for text and GUIDs, DEFAULT in parentheses, IDENTITY as INTEGER PRIMARY KEY.
        void ColumnDef(List<Tok> item, string table, out List<Tok> def)
        {
            def = new List<Tok>(item); string col = item[0].S, pending = null;
            var type = ColType.FromDecl(item.Count > 1 ? item[1].S : null);
            bool identity = false, pk = false;
            for (int j = 1; j < def.Count; j++)
            {
                string u = def[j].U;
                if (u == "IDENTITY") { int e = j + 1 < def.Count && def[j + 1].Is("(") ? TSql.Close(def, j + 1) + 1 : j + 1; def.RemoveRange(j, e - j); j--; identity = true; continue; }
                if (u == "CONSTRAINT") { pending = def[j + 1].S; j++; continue; }
                if (u == "COLLATE") { def[j + 1] = new Tok(K.Word, def[j + 1].S.Contains("_CS") || def[j + 1].S.EndsWith("_BIN") ? "BINARY" : "NOCASE"); type = null; }
                if (u == "DEFAULT" && j + 1 < def.Count && !def[j + 1].Is("("))
                {
                    int s = j + 1, e = TSql.OperandEnd(def, def[s].Is("-") ? s + 1 : s);
                    def.Insert(e, new Tok(K.Op, ")")); def.Insert(s, new Tok(K.Op, "("));
                }
                Cons c = null;
                if (u == "PRIMARY") { pk = true; c = new Cons { Kind = "PK", Name = pending ?? "PK__" + table }; }
                if (u == "UNIQUE") c = new Cons { Kind = "UQ", Name = pending ?? "UQ__" + table + "__" + col };
                if (u == "REFERENCES") c = new Cons { Kind = "FK", Name = pending ?? "FK__" + table + "__" + col, RefTable = def[j + 1].S };
                if (c != null) { c.Table = table; c.Cols = new[] { col }; lock (Cat.Lock) Cat.Constraints.Add(c); }
                if (c != null || u == "DEFAULT" || u == "CHECK") pending = null;
            }
            int tEnd = def.Count > 2 && def[2].Is("(") ? TSql.Close(def, 2) + 1 : 2;
            if (identity && pk) { def.RemoveRange(1, tEnd - 1); def.Insert(1, new Tok(K.Word, "INTEGER")); tEnd = 2; }
            if (type != null && (type.IsText || type.Tds == T.Guid)) def.InsertRange(tEnd, new[] { new Tok(K.Word, "COLLATE"), new Tok(K.Word, "NOCASE") });
        }

        // CREATE / ALTER VIEW: created in SQLite; a single-table view also gets a write route to its base table.
        void CreateView(List<Tok> t, int i)
        {
            string name = t[i].S;
            int asAt = i + 1; int d = 0;
            for (; asAt < t.Count; asAt++) { if (t[asAt].Is("(")) d++; else if (t[asAt].Is(")")) d--; else if (d == 0 && t[asAt].U == "AS") break; }
            var colList = t[i + 1].Is("(") ? Cols(t, i + 1) : null;
            var sel = t.Skip(asAt + 1).ToList();
            Sql("DROP VIEW IF EXISTS \"" + name + "\"");
            var head = new List<Tok> { new Tok(K.Word, "CREATE"), new Tok(K.Word, "VIEW"), new Tok(K.Ident, name) };
            if (colList != null) head.AddRange(t.GetRange(i + 1, TSql.Close(t, i + 1) - i));
            head.Add(new Tok(K.Word, "AS"));
            try { Sql(TSql.Join(head.Concat(sel))); } catch (Mono.Data.Sqlite.SqliteException e) { throw MapError(e, null, null); }
            lock (Cat.Lock) Cat.Views[name] = Route(sel, colList);
        }

        static ViewRoute Route(List<Tok> s, string[] colList)
        {
            int from = -1, d = 0, end = s.Count;
            for (int j = 0; j < s.Count; j++)
            {
                if (s[j].Is("(")) d++; else if (s[j].Is(")")) d--;
                else if (d == 0 && s[j].U == "FROM" && from < 0) from = j;
                else if (d == 0 && (s[j].U == "ORDER" || s[j].U == "LIMIT") && end == s.Count) end = j;
            }
            if (s[0].U != "SELECT" || s[1].U == "DISTINCT" || from < 0 || from + 1 >= end || !s[from + 1].IsName) return null;
            int w = from + 2; string alias = null;
            if (w < end && s[w].U == "AS") w++;
            if (w < end && s[w].IsName && s[w].U != "WHERE") alias = s[w++].S;
            if (w < end && s[w].U != "WHERE") return null; // joins, GROUP BY, UNION: not writable
            var v = new ViewRoute { Base = s[from + 1].S };
            if (w < end) v.Where = s.GetRange(w + 1, end - w - 1);
            if (v.Where != null && alias != null) for (int j = v.Where.Count - 2; j >= 0; j--) if (v.Where[j].S == alias && v.Where[j + 1].Is(".")) v.Where.RemoveRange(j, 2);
            var items = SplitCommas(s, 1, from);
            for (int k = 0; k < items.Count; k++)
            {
                var it = items[k]; string col = null, nm = null;
                if (it.Count >= 3 && it[0].IsName && it[1].Is(".") && it[2].IsName) it = it.Skip(2).ToList();
                if (it.Count == 1 && it[0].IsName) col = nm = it[0].S;
                else if (it.Count == 3 && it[0].IsName && it[1].U == "AS" && it[2].IsName) { col = it[0].S; nm = it[2].S; }
                else if (it.Count == 2 && it[0].IsName && it[1].IsName) { col = it[0].S; nm = it[1].S; }
                else if (it.Count >= 3 && it[0].IsName && it[1].Is("=") && it.Skip(2).Count(x => !x.Is(".")) == 1 && it.Last().IsName) { nm = it[0].S; col = it.Last().S; }
                if (colList != null && k < colList.Length && col != null) nm = colList[k];
                if (col != null) v.Map[nm] = col;
            }
            return v;
        }

        // CREATE PROCEDURE name [(] @p type [= default] [OUTPUT], ... [)] [WITH ...] AS body
        void CreateProc(List<Tok> t, int i)
        {
            if (t[i + 1].Is(".")) i += 2;
            var p = new Proc { Name = t[i].S }; int j = i + 1;
            bool paren = j < t.Count && t[j].Is("("); if (paren) j++;
            while (j < t.Count && t[j].K == K.Var)
            {
                var pp = new ProcParam { Name = t[j++].S };
                if (t[j].U == "AS") j++;
                int s = j;
                while (j < t.Count && !t[j].Is(",") && !t[j].Is("=") && !t[j].Is(")") && t[j].U != "OUTPUT" && t[j].U != "OUT" && t[j].U != "READONLY" && t[j].U != "AS" && t[j].U != "WITH")
                    j = t[j].Is("(") ? TSql.Close(t, j) + 1 : j + 1;
                pp.Type = ColType.FromDecl(TSql.Join(t.GetRange(s, j - s)));
                if (t[j].Is("=")) { s = ++j; while (!t[j].Is(",") && !t[j].Is(")") && t[j].U != "OUTPUT" && t[j].U != "OUT" && t[j].U != "AS") j++; pp.Default = t.GetRange(s, j - s); }
                while (t[j].U == "OUTPUT" || t[j].U == "OUT" || t[j].U == "READONLY") { pp.Output |= t[j].U != "READONLY"; j++; }
                if (t[j].Is(",")) j++;
                p.Params.Add(pp);
            }
            if (paren) j++;
            if (t[j].U == "WITH") { j++; while (t[j].U != "AS" || t[j - 1].U == "EXECUTE") j++; }
            if (t[j].U != "AS") throw new SqlError(102, "Incorrect syntax near '" + t[j].S + "'.");
            p.Body = TSql.Parse(t.GetRange(j + 1, t.Count - j - 1));
            lock (Cat.Lock) Cat.Procs[p.Name] = p;
        }
    }
}
