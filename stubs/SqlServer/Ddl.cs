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
                // Dropping a procedure name that does not exist passes silently here, while SQL
                // Server raises an error unless IF EXISTS is given.
                lock (Cat.Lock) foreach (var n in src.Skip(i + 1).Where(x => x.IsName && x.U != "IF" && x.U != "EXISTS" && !x.S.Equals("dbo", StringComparison.OrdinalIgnoreCase))) { Cat.Procs.Remove(n.S); CatalogProc(n.S, null); }
                return;
            }
            switch (what)
            {
                case "LOGIN": LoginDdl(verb, src); return;
                // These statements do nothing here and report success, while SQL Server creates,
                // alters or drops the user, role or schema.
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
                // Dropping an unknown login succeeds here, while SQL Server reports an error.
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
                    // An unnamed constraint gets a fixed name built from kind, table and columns,
                    // e.g. a PRIMARY KEY (Id) on Orders becomes PK__Orders__Id. SQL Server instead
                    // ends its generated names with a unique hex suffix.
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
            if (item.Count > 1 && item[1].S.IndexOf("date", StringComparison.OrdinalIgnoreCase) >= 0) lock (Cat.Lock) Cat.DateColumns.Add(col);
            for (int j = 1; j < def.Count; j++)
            {
                string u = def[j].U;
                if (u == "IDENTITY") { int e = j + 1 < def.Count && def[j + 1].Is("(") ? TSql.Close(def, j + 1) + 1 : j + 1; def.RemoveRange(j, e - j); j--; identity = true; continue; }
                if (u == "CONSTRAINT") { pending = def[j + 1].S; j++; continue; }
                // Every collation becomes SQLite's BINARY or NOCASE, so SQL Server's accent, width
                // and code-page rules are not kept.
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
            // IDENTITY survives only together with PRIMARY KEY, as INTEGER PRIMARY KEY. On any
            // other column it was removed above, so no values are generated, unlike SQL Server.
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
            // Dropping first makes CREATE VIEW over an existing name replace that view silently,
            // while SQL Server fails because the object already exists.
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
                pp.Decl = TSql.Join(t.GetRange(s, j - s));
                pp.Type = ColType.FromDecl(pp.Decl);
                if (t[j].Is("=")) { s = ++j; while (!t[j].Is(",") && !t[j].Is(")") && t[j].U != "OUTPUT" && t[j].U != "OUT" && t[j].U != "AS") j++; pp.Default = t.GetRange(s, j - s); }
                while (t[j].U == "OUTPUT" || t[j].U == "OUT" || t[j].U == "READONLY") { pp.Output |= t[j].U != "READONLY"; j++; }
                if (t[j].Is(",")) j++;
                p.Params.Add(pp);
            }
            if (paren) j++;
            if (t[j].U == "WITH") { j++; while (t[j].U != "AS" || t[j - 1].U == "EXECUTE") j++; }
            if (t[j].U != "AS") throw new SqlError(102, "Incorrect syntax near '" + t[j].S + "'.");
            p.Body = TSql.Parse(t.GetRange(j + 1, t.Count - j - 1));
            // An existing procedure of the same name is overwritten without error, while SQL
            // Server's CREATE PROCEDURE fails in that case.
            lock (Cat.Lock) Cat.Procs[p.Name] = p;
            CatalogProc(p.Name, p);
        }

        // The catalog views that SQL Server keeps in sys: tables, views and their columns read from SQLite's own
        // schema (a column without a declared type is sql_variant), types as a table, and procedures and their
        // parameters as tables kept by CREATE / DROP PROCEDURE.
        public void CreateCatalog()
        {
            const string user = " AND name NOT LIKE 'sys.%' AND name NOT LIKE 'sqlite%'";
            const string baseType = "lower(trim(CASE WHEN p.type = '' THEN 'sql_variant' WHEN instr(p.type, '(') > 0 THEN substr(p.type, 1, instr(p.type, '(') - 1) ELSE p.type END))";
            const string len = "CAST(substr(p.type, instr(p.type, '(') + 1) AS INTEGER)";
            Sql("CREATE TABLE \"sys.types\" (name TEXT COLLATE NOCASE, system_type_id INTEGER, user_type_id INTEGER, max_length INTEGER)");
            // Only these types are listed. SQL Server's sys.types also holds others, such as
            // smallmoney, datetimeoffset, hierarchyid and geography.
            Sql("INSERT INTO \"sys.types\" VALUES ('bigint',127,127,8),('binary',173,173,8000),('bit',104,104,1),('char',175,175,8000),('date',40,40,3)," +
                "('datetime',61,61,8),('datetime2',42,42,8),('decimal',106,106,17),('float',62,62,8),('image',34,34,16),('int',56,56,4),('money',60,60,8)," +
                "('nchar',239,239,8000),('ntext',99,99,16),('numeric',108,108,17),('nvarchar',231,231,8000),('real',59,59,4),('smalldatetime',58,58,4)," +
                "('smallint',52,52,2),('sql_variant',98,98,8016),('sysname',231,256,256),('text',35,35,16),('time',41,41,5),('tinyint',48,48,1),('uniqueidentifier',36,36,16)," +
                "('varbinary',165,165,8000),('varchar',167,167,8000),('xml',241,241,-1)");
            // These views expose only object_id and name, far fewer columns than SQL Server's. The
            // ids are sqlite_master rowids rather than SQL Server object ids.
            Sql("CREATE VIEW \"sys.tables\" AS SELECT rowid AS object_id, name FROM sqlite_master WHERE type = 'table'" + user);
            Sql("CREATE VIEW \"sys.views\" AS SELECT rowid AS object_id, name FROM sqlite_master WHERE type = 'view'" + user);
            Sql("CREATE VIEW \"sys.sql_modules\" AS SELECT rowid AS object_id, sql AS definition FROM sqlite_master WHERE type = 'view'" + user);
            Sql("CREATE VIEW \"sys.columns\" AS SELECT m.rowid AS object_id, p.name AS name, p.cid + 1 AS column_id, t.system_type_id, t.user_type_id, " +
                "CASE WHEN instr(p.type, '(') = 0 THEN t.max_length WHEN " + len + " < 0 THEN -1 WHEN t.name IN ('nchar', 'nvarchar') THEN 2 * " + len +
                " WHEN t.name IN ('decimal', 'numeric') THEN t.max_length ELSE " + len + " END AS max_length, 1 - p.\"notnull\" AS is_nullable " +
                "FROM sqlite_master m JOIN pragma_table_info(m.name) p LEFT JOIN \"sys.types\" t ON t.name = " + baseType + " AND t.user_type_id = t.system_type_id " +
                "WHERE m.type IN ('table', 'view')" + user.Replace("name", "m.name"));
            // Like the views above, this table carries only object_id and name, out of the many
            // columns SQL Server's sys.procedures has.
            Sql("CREATE TABLE \"sys.procedures\" (object_id INTEGER PRIMARY KEY, name TEXT COLLATE NOCASE)");
            Sql("CREATE TABLE \"sys.parameters\" (object_id INTEGER, name TEXT COLLATE NOCASE, parameter_id INTEGER, system_type_id INTEGER, user_type_id INTEGER, " +
                "max_length INTEGER, is_output INTEGER, has_default_value INTEGER, default_value TEXT)");
        }

        // Keeps sys.procedures and sys.parameters in step with a created (p) or dropped (null) procedure. As on SQL
        // Server, has_default_value and default_value say nothing about T-SQL defaults.
        void CatalogProc(string name, Proc p)
        {
            using (var c = Db.CreateCommand())
            {
                c.CommandText = "DELETE FROM \"sys.parameters\" WHERE object_id IN (SELECT object_id FROM \"sys.procedures\" WHERE name = @n); DELETE FROM \"sys.procedures\" WHERE name = @n";
                c.Parameters.AddWithValue("@n", name);
                c.ExecuteNonQuery();
                if (p == null) return;
                c.CommandText = "INSERT INTO \"sys.procedures\" (name) VALUES (@n); SELECT last_insert_rowid()";
                long id = Convert.ToInt64(c.ExecuteScalar());
                for (int k = 0; k < p.Params.Count; k++)
                {
                    c.Parameters.Clear();
                    c.CommandText = "INSERT INTO \"sys.parameters\" SELECT @id, @n, @k, system_type_id, user_type_id, CASE WHEN @len IS NULL THEN max_length WHEN @len < 0 THEN -1 " +
                        "WHEN name IN ('nchar', 'nvarchar') THEN 2 * @len ELSE @len END, @out, 0, NULL FROM \"sys.types\" WHERE name = @t AND user_type_id = system_type_id";
                    string decl = p.Params[k].Decl.Trim(); int open = decl.IndexOf('(');
                    int len = 0; bool sized = open > 0 && int.TryParse(decl.Substring(open + 1).TrimEnd(')', ' ').Split(',')[0].Trim(), out len);
                    c.Parameters.AddWithValue("@id", id); c.Parameters.AddWithValue("@n", p.Params[k].Name); c.Parameters.AddWithValue("@k", k + 1);
                    c.Parameters.AddWithValue("@len", sized && !decl.StartsWith("decimal", StringComparison.OrdinalIgnoreCase) && !decl.StartsWith("numeric", StringComparison.OrdinalIgnoreCase) ? (object)len : DBNull.Value);
                    c.Parameters.AddWithValue("@out", p.Params[k].Output ? 1 : 0); c.Parameters.AddWithValue("@t", (open > 0 ? decl.Substring(0, open) : decl).Trim());
                    c.ExecuteNonQuery();
                }
            }
        }
    }
}
