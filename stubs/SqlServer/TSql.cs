// Stands in for Microsoft SQL Server: a TDS endpoint that runs T-SQL on SQLite. This file: T-SQL tokens, statements and the rewrite to SQLite.
using System;
using System.Globalization;
using System.Collections.Generic;
using System.Linq;
using System.Text;

namespace SqlServerStandIn
{
    /// <summary>
    /// T-SQL text is split into tokens, grouped into statements and IF, WHILE and BEGIN blocks, and
    /// rewritten token by token into SQLite. Only the T-SQL forms that the rewrite handles are
    /// translated, and the results differ from SQL Server in the places noted below.
    /// </summary>
    enum K { Word, Ident, Str, Num, Var, Op, Blob }

    class Tok
    {
        public K K; public string S;
        public Tok(K k, string s) { K = k; S = s; }
        public string U { get { return K == K.Word ? S.ToUpperInvariant() : null; } }
        public bool Is(string op) { return (K == K.Op || K == K.Word) && string.Equals(S, op, StringComparison.OrdinalIgnoreCase); }
        public bool IsName { get { return K == K.Word || K == K.Ident; } }
        public string Sql
        {
            get
            {
                switch (K)
                {
                    case K.Ident: return "\"" + S.Replace("\"", "\"\"") + "\"";
                    case K.Str: return "'" + S.Replace("'", "''") + "'";
                    case K.Blob: return "x'" + S + "'";
                    default: return S;
                }
            }
        }
        public override string ToString() { return Sql; }
    }

    class Node { }
    class Stmt : Node { public List<Tok> Toks; public string Kw { get { return Toks[0].U; } } }
    class IfNode : Node { public List<Tok> Cond; public Node Then, Else; public bool Loop; }
    class Block : Node { public List<Node> Body = new List<Node>(); }

    static class TSql
    {
        public static List<Tok> Tokenize(string s)
        {
            var r = new List<Tok>(); int i = 0, n = s.Length;
            while (i < n)
            {
                char c = s[i];
                if (char.IsWhiteSpace(c)) { i++; continue; }
                if (c == '-' && i + 1 < n && s[i + 1] == '-') { while (i < n && s[i] != '\n') i++; continue; }
                if (c == '/' && i + 1 < n && s[i + 1] == '*') { int e = s.IndexOf("*/", i + 2); i = e < 0 ? n : e + 2; continue; }
                if ((c == 'N' || c == 'n') && i + 1 < n && s[i + 1] == '\'') { i++; c = '\''; }
                if (c == '\'' || c == '[' || c == '"')
                {
                    char close = c == '[' ? ']' : c; var sb = new StringBuilder(); i++;
                    while (i < n) { if (s[i] == close) { if (i + 1 < n && s[i + 1] == close) { sb.Append(close); i += 2; continue; } break; } sb.Append(s[i++]); }
                    i++;
                    r.Add(new Tok(c == '\'' ? K.Str : K.Ident, sb.ToString()));
                    continue;
                }
                if (c == '0' && i + 1 < n && (s[i + 1] == 'x' || s[i + 1] == 'X'))
                {
                    int st = i += 2; while (i < n && Uri.IsHexDigit(s[i])) i++;
                    string hex = s.Substring(st, i - st); r.Add(new Tok(K.Blob, hex.Length % 2 == 1 ? "0" + hex : hex)); continue;
                }
                if (char.IsDigit(c) || (c == '.' && i + 1 < n && char.IsDigit(s[i + 1])))
                {
                    int st = i; while (i < n && (char.IsDigit(s[i]) || s[i] == '.')) i++;
                    if (i < n && (s[i] == 'e' || s[i] == 'E') && i + 1 < n && (char.IsDigit(s[i + 1]) || s[i + 1] == '-' || s[i + 1] == '+')) { i += 2; while (i < n && char.IsDigit(s[i])) i++; }
                    r.Add(new Tok(K.Num, s.Substring(st, i - st))); continue;
                }
                if (char.IsLetter(c) || c == '_' || c == '@' || c == '#')
                {
                    int st = i++; while (i < n && (char.IsLetterOrDigit(s[i]) || s[i] == '_' || s[i] == '@' || s[i] == '#' || s[i] == '$')) i++;
                    r.Add(new Tok(c == '@' ? K.Var : K.Word, s.Substring(st, i - st))); continue;
                }
                string two = i + 1 < n ? s.Substring(i, 2) : null;
                if (two == "<=" || two == ">=" || two == "<>" || two == "!=" || two == "||") { r.Add(new Tok(K.Op, two)); i += 2; continue; }
                if (two == "!<" || two == "!>") { r.Add(new Tok(K.Op, two == "!<" ? ">=" : "<=")); i += 2; continue; }
                r.Add(new Tok(K.Op, c.ToString())); i++;
            }
            return r;
        }

        // Splits a batch into GO-separated parts (used for db/ files).
        public static List<string> SplitGo(string text)
        {
            var parts = new List<string>(); var sb = new StringBuilder();
            foreach (var line in text.Replace("\r", "").Split('\n'))
            {
                if (line.Trim().Equals("GO", StringComparison.OrdinalIgnoreCase)) { parts.Add(sb.ToString()); sb.Clear(); }
                else sb.AppendLine(line);
            }
            parts.Add(sb.ToString());
            return parts.Where(p => p.Trim().Length > 0).ToList();
        }

        static readonly HashSet<string> Starters = new HashSet<string> { "SELECT", "INSERT", "UPDATE", "DELETE", "SET", "DECLARE", "IF", "WHILE", "BEGIN", "EXEC", "EXECUTE",
            "RETURN", "PRINT", "RAISERROR", "THROW", "CREATE", "ALTER", "DROP", "GRANT", "DENY", "REVOKE", "COMMIT", "ROLLBACK", "SAVE", "USE", "TRUNCATE", "WITH", "MERGE" };

        public static List<Node> Parse(List<Tok> t)
        {
            int i = 0; var r = new List<Node>();
            while (i < t.Count) { var nd = ParseStmt(t, ref i); if (nd != null) r.Add(nd); }
            return r;
        }

        static Node ParseStmt(List<Tok> t, ref int i)
        {
            while (i < t.Count && t[i].Is(";")) i++;
            if (i >= t.Count) return null;
            string kw = t[i].U;
            if (kw == "BEGIN" && !(i + 1 < t.Count && (t[i + 1].U == "TRAN" || t[i + 1].U == "TRANSACTION")))
            {
                var b = new Block(); i++;
                if (i < t.Count && (t[i].U == "TRY")) throw new SqlError(102, "Incorrect syntax near 'TRY'. BEGIN TRY is not supported by the stand-in.");
                while (i < t.Count && t[i].U != "END") { var nd = ParseStmt(t, ref i); if (nd != null) b.Body.Add(nd); }
                i++;
                return b;
            }
            if (kw == "IF" || kw == "WHILE")
            {
                var n = new IfNode { Loop = kw == "WHILE" }; int s = ++i;
                i = ScanEnd(t, s, true);
                n.Cond = t.GetRange(s, i - s);
                n.Then = ParseStmt(t, ref i);
                while (i < t.Count && t[i].Is(";")) i++;
                if (!n.Loop && i < t.Count && t[i].U == "ELSE") { i++; n.Else = ParseStmt(t, ref i); }
                return n;
            }
            int start = i;
            if ((kw == "CREATE" || kw == "ALTER") && IsModule(t, i)) i = t.Count;
            else i = ScanEnd(t, i, false);
            return new Stmt { Toks = t.GetRange(start, i - start) };
        }

        static bool IsModule(List<Tok> t, int i)
        {
            for (int j = i + 1; j < t.Count && j < i + 4; j++)
            {
                string u = t[j].U;
                if (u == "PROCEDURE" || u == "PROC" || u == "VIEW" || u == "FUNCTION" || u == "TRIGGER") return true;
                if (u != "OR" && u != "ALTER") return false;
            }
            return false;
        }

        // Index where the statement starting at s ends: at ';', ELSE/END of a block, or the first keyword that starts another statement.
        static int ScanEnd(List<Tok> t, int s, bool cond)
        {
            int depth = 0, cases = 0; string first = cond ? "IF" : t[s].U; bool seenSel = false, seenSet = false;
            for (int j = cond ? s : s + 1; j < t.Count; j++)
            {
                var k = t[j]; string u = k.U, prev = j > 0 ? (t[j - 1].U ?? t[j - 1].S) : "";
                if (k.Is("(")) depth++;
                else if (k.Is(")")) depth--;
                if (depth > 0) continue;
                if (k.Is(";")) return j;
                if (u == "CASE") cases++;
                if (u == "END") { if (cases > 0) { cases--; continue; } return j; }
                if (u == "ELSE" && cases == 0) return j;
                if (u == null || !Starters.Contains(u)) continue;
                if (u == "WITH") continue;
                if (u == "SELECT" && (prev == "UNION" || prev == "ALL" || prev == "EXCEPT" || prev == "INTERSECT" || prev == "(")) continue;
                if (!seenSel && (u == "SELECT" || u == "EXEC" || u == "EXECUTE") && (first == "INSERT" || first == "WITH")) { seenSel = true; continue; }
                if (!seenSel && (u == "INSERT" || u == "UPDATE" || u == "DELETE") && first == "WITH") { seenSel = true; continue; }
                if (u == "SET" && first == "UPDATE" && !seenSet) { seenSet = true; continue; }
                bool ddl = first == "CREATE" || first == "ALTER";
                if (ddl && (u == "DELETE" || u == "UPDATE") && prev == "ON") continue;
                if (ddl && u == "SET" && (prev == "DELETE" || prev == "UPDATE")) continue;
                if (u == "IF" && (prev == "TABLE" || prev == "VIEW" || prev == "PROCEDURE" || prev == "PROC" || prev == "INDEX")) continue;
                if ((first == "GRANT" || first == "DENY" || first == "REVOKE") && (prev == first || prev == ",")) continue;
                return j;
            }
            return t.Count;
        }

        public static int Close(List<Tok> t, int open)
        {
            int d = 0;
            for (int j = open; j < t.Count; j++) { if (t[j].Is("(")) d++; else if (t[j].Is(")") && --d == 0) return j; }
            throw new SqlError(102, "Incorrect syntax near '('.");
        }

        public static string Join(IEnumerable<Tok> toks)
        {
            var sb = new StringBuilder(); Tok prev = null;
            foreach (var k in toks)
            {
                if (prev != null && !k.Is(".") && !prev.Is(".") && !(k.Is("(") && prev.K == K.Word)) sb.Append(' ');
                sb.Append(k.Sql); prev = k;
            }
            return sb.ToString();
        }

        static bool IsCharType(string u) { return u == "NVARCHAR" || u == "VARCHAR" || u == "NCHAR" || u == "CHAR" || u == "NTEXT" || u == "TEXT" || u == "SYSNAME"; }

        // The one place where T-SQL becomes SQLite. ctx answers @@ values, variable types and view routing.
        public static string Rewrite(List<Tok> src, Session ctx) { return Join(RewriteToks(src, ctx)); }

        static bool IsDateOperand(List<Tok> t, int i)
        {
            DateTime d;
            if (t[i].S.Length != 8 || !DateTime.TryParseExact(t[i].S, "yyyyMMdd", CultureInfo.InvariantCulture, DateTimeStyles.None, out d)) return false;
            int col = t[i - 1 < 0 ? 0 : i - 1].U == "AND" && i >= 4 && t[i - 3].U == "BETWEEN" ? i - 4 : i - 2;
            if (col < 0 || !(t[i - 1].U == "BETWEEN" || t[i - 1].U == "AND" || new[] { "=", "<", ">", "<=", ">=", "<>", "!=" }.Contains(t[i - 1].S))) return false;
            lock (Cat.Lock) return t[col].IsName && Cat.DateColumns.Contains(t[col].S);
        }

        public static List<Tok> RewriteToks(List<Tok> src, Session ctx)
        {
            var t = new List<Tok>(src);
            for (int i = 0; i < t.Count; i++)
            {
                var k = t[i]; string u = k.U;
                // SQL Server reads 'yyyyMMdd' compared with a date column as a date; dates are stored as ISO text here.
                if (k.K == K.Str && IsDateOperand(t, i)) { t[i] = new Tok(K.Str, k.S.Substring(0, 4) + "-" + k.S.Substring(4, 2) + "-" + k.S.Substring(6, 2)); continue; }
                // schema and database prefixes: db.dbo.x, db..x, dbo.x
                if (k.IsName && i + 2 < t.Count && t[i + 1].Is(".") && (i == 0 || !t[i - 1].Is(".")))
                {
                    if (t[i + 2].Is(".")) { t.RemoveRange(i, 3); i--; continue; }
                    if (i + 4 < t.Count && t[i + 2].IsName && t[i + 3].Is(".") && t[i + 4].IsName) { t.RemoveRange(i, 4); i--; continue; }
                    if (k.S.Equals("dbo", StringComparison.OrdinalIgnoreCase)) { t.RemoveRange(i, 2); i--; continue; }
                    if (k.S.Equals("sys", StringComparison.OrdinalIgnoreCase) && t[i + 2].IsName) { t[i] = new Tok(K.Ident, "sys." + t[i + 2].S.ToLowerInvariant()); t.RemoveRange(i + 1, 2); continue; }
                }
                if (k.K == K.Var && k.S.StartsWith("@@")) { t[i] = ctx.SystemVar(k.S.ToUpperInvariant()); continue; }
                if (u == null) continue;
                bool call = i + 1 < t.Count && t[i + 1].Is("(");
                if (u == "CURRENT_TIMESTAMP") { t[i] = new Tok(K.Word, "GETDATE"); t.Insert(i + 1, new Tok(K.Op, "(")); t.Insert(i + 2, new Tok(K.Op, ")")); }
                else if (u == "SYSTEM_USER") { t[i] = new Tok(K.Word, "SUSER_SNAME"); t.Insert(i + 1, new Tok(K.Op, "(")); t.Insert(i + 2, new Tok(K.Op, ")")); }
                else if (u == "ISNULL" && call) t[i] = new Tok(K.Word, "IFNULL");
                else if (u == "SUBSTRING" && call) t[i] = new Tok(K.Word, "substr");
                else if (u == "SCOPE_IDENTITY" && call) t[i] = new Tok(K.Word, "last_insert_rowid");
                else if ((u == "LEFT" || u == "RIGHT") && call) t[i] = new Tok(K.Word, u + "_");
                else if ((u == "CLUSTERED" || u == "NONCLUSTERED" || u == "ROWGUIDCOL") && i > 0) { t.RemoveAt(i); i--; }
                else if (u == "NOT" && i + 2 < t.Count && t[i + 1].U == "FOR" && t[i + 2].U == "REPLICATION") { t.RemoveRange(i, 3); i--; }
                else if (u == "TEXTIMAGE_ON" || (u == "ON" && i + 1 < t.Count && t[i + 1].S.Equals("PRIMARY", StringComparison.OrdinalIgnoreCase) && !(i + 2 < t.Count && t[i + 2].U == "KEY")))
                { t.RemoveRange(i, 2); i--; }
                else if ((u == "WITH" || u == "INCLUDE") && i > 0 && call) { t.RemoveRange(i, Close(t, i + 1) - i + 1); i--; }
                else if (u == "MAX" && i > 0 && t[i - 1].Is("(") && i + 1 < t.Count && t[i + 1].Is(")")) t[i] = new Tok(K.Num, "-1");
                else if ((u == "DATEADD" || u == "DATEDIFF" || u == "DATEPART" || u == "DATENAME") && call && i + 2 < t.Count && t[i + 2].IsName) t[i + 2] = new Tok(K.Str, t[i + 2].S.ToLowerInvariant());
                else if (u == "CONVERT" && call)
                {
                    int cl = Close(t, i + 1), comma = t.FindIndex(i + 2, x => x.Is(","));
                    int comma2 = t.FindIndex(comma + 1, cl - comma, x => x.Is(","));
                    var type = t.GetRange(i + 2, comma - i - 2);
                    // The optional third CONVERT argument, the style, is dropped. Styled date or
                    // number formats therefore come out as a plain CAST gives them, unlike in SQL
                    // Server.
                    var expr = t.GetRange(comma + 1, (comma2 < 0 ? cl : comma2) - comma - 1);
                    var repl = new List<Tok> { new Tok(K.Word, "CAST"), new Tok(K.Op, "(") };
                    repl.AddRange(expr); repl.Add(new Tok(K.Word, "AS")); repl.AddRange(type); repl.Add(new Tok(K.Op, ")"));
                    t.RemoveRange(i, cl - i + 1); t.InsertRange(i, repl);
                }
            }
            // TOP (n) -> LIMIT (n) at the end of the same SELECT
            for (int i = 0; i < t.Count; i++)
            {
                if (t[i].U != "SELECT") continue;
                int j = i + 1;
                if (j < t.Count && (t[j].U == "DISTINCT" || t[j].U == "ALL")) j++;
                if (j >= t.Count || t[j].U != "TOP") continue;
                int e = t[j + 1].Is("(") ? Close(t, j + 1) + 1 : j + 2;
                var n = t.GetRange(j + 1, e - j - 1);
                // Any percentage, not only 100, removes the limit entirely here, while SQL Server
                // returns that share of the rows.
                bool percent = e < t.Count && t[e].U == "PERCENT";
                t.RemoveRange(j, e - j + (percent ? 1 : 0));
                if (percent) continue; // TOP 100 PERCENT (views with ORDER BY): no limit
                int d = 0, end = j;
                for (; end < t.Count; end++) { if (t[end].Is("(")) d++; else if (t[end].Is(")") && --d < 0) break; if (d == 0 && t[end].U == "RETURNING") break; }
                var lim = new List<Tok> { new Tok(K.Word, "LIMIT"), new Tok(K.Op, "(") }; lim.AddRange(n); lim.Add(new Tok(K.Op, ")"));
                t.InsertRange(end, lim);
            }
            // select-list items "alias = expr" -> "expr AS alias"
            for (int i = 0; i < t.Count; i++)
            {
                if (t[i].U != "SELECT") continue;
                int d = 0, item = i + 1;
                for (int j = i + 1; j <= t.Count; j++)
                {
                    bool end = j == t.Count || (d == 0 && (t[j].Is(",") || t[j].Is(")") || t[j].U == "FROM" || t[j].U == "WHERE" || t[j].U == "UNION" || t[j].U == "LIMIT" || t[j].U == "ORDER" || t[j].U == "GROUP"));
                    if (end)
                    {
                        if (j - item > 2 && t[item].IsName && t[item].U != "DISTINCT" && t[item + 1].Is("="))
                        {
                            var alias = t[item]; t.RemoveRange(item, 2); j -= 2;
                            t.Insert(j, new Tok(K.Word, "AS")); t.Insert(j + 1, alias); j += 2;
                        }
                        if (j == t.Count || !t[j].Is(",")) break;
                        item = j + 1;
                    }
                    else if (t[j].Is("(")) d++;
                    else if (t[j].Is(")")) d--;
                }
            }
            // OUTPUT INSERTED.x / DELETED.x -> RETURNING x
            int o = t.FindIndex(x => x.U == "OUTPUT");
            if (o > 0 && (t[0].U == "INSERT" || t[0].U == "UPDATE" || t[0].U == "DELETE"))
            {
                int e = o + 1, d = 0;
                for (; e < t.Count; e++)
                {
                    if (t[e].Is("(")) d++; else if (t[e].Is(")")) d--;
                    if (d == 0 && (t[e].U == "VALUES" || t[e].U == "SELECT" || t[e].U == "WHERE" || t[e].U == "FROM" || t[e].U == "DEFAULT")) break;
                    if (t[e].U == "INTO") throw new SqlError(102, "OUTPUT ... INTO is not supported by the stand-in; use OUTPUT INSERTED.[col].");
                }
                var ret = t.GetRange(o + 1, e - o - 1);
                // SQLite's RETURNING gives the row as it is after an UPDATE. So DELETED.x in an
                // UPDATE yields the new value here, whereas SQL Server yields the old one.
                for (int r = ret.Count - 2; r >= 0; r--) if ((ret[r].U == "INSERTED" || ret[r].U == "DELETED") && ret[r + 1].Is(".")) ret.RemoveRange(r, 2);
                t.RemoveRange(o, e - o);
                t.Add(new Tok(K.Word, "RETURNING")); t.AddRange(ret);
            }
            if (t.Count > 1 && t[0].U == "INSERT" && t[1].U != "INTO") t.Insert(1, new Tok(K.Word, "INTO"));
            if (t.Count > 1 && t[0].U == "DELETE" && t[1].U != "FROM") t.Insert(1, new Tok(K.Word, "FROM"));
            // TRUNCATE becomes a plain DELETE, so delete triggers fire. SQL Server's TRUNCATE
            // TABLE fires none and reseeds identity columns.
            if (t.Count > 1 && t[0].U == "TRUNCATE") { t.RemoveRange(0, 2); t.InsertRange(0, new[] { new Tok(K.Word, "DELETE"), new Tok(K.Word, "FROM") }); }
            ctx.RouteViewWrite(t);
            Concat(t, ctx);
            return t;
        }

        // T-SQL '+' joins strings: a chain of '+' with a string operand (literal, string variable, CAST AS char type) becomes '||'.
        static void Concat(List<Tok> t, Session ctx)
        {
            for (int i = 0; i < t.Count; i++)
            {
                if (!t[i].Is("+")) continue;
                int ls = OperandStart(t, i), re = OperandEnd(t, i + 1);
                // A '+' whose operands are both columns or other expressions not recognised as
                // strings stays '+'. SQLite then adds the text values numerically, whereas SQL
                // Server concatenates two character columns.
                if (!IsStr(t, ls, i, ctx) && !IsStr(t, i + 1, re, ctx)) continue;
                t[i] = new Tok(K.Op, "||");
                for (int j = re; j < t.Count && t[j].Is("+"); j = OperandEnd(t, j + 1)) t[j] = new Tok(K.Op, "||");
                for (int j = ls - 1; j > 0 && t[j].Is("+"); j = OperandStart(t, j) - 1) t[j] = new Tok(K.Op, "||");
            }
        }

        public static int OperandEnd(List<Tok> t, int i)
        {
            if (i >= t.Count) return i;
            if (t[i].Is("(")) return Close(t, i) + 1;
            if (t[i].K == K.Word && i + 1 < t.Count && t[i + 1].Is("(")) return Close(t, i + 1) + 1;
            while (i + 2 < t.Count && t[i].IsName && t[i + 1].Is(".")) i += 2;
            return i + 1;
        }

        static int OperandStart(List<Tok> t, int end)
        {
            int i = end - 1;
            if (i < 0) return 0;
            if (t[i].Is(")"))
            {
                int d = 0;
                for (; i >= 0; i--) { if (t[i].Is(")")) d++; else if (t[i].Is("(") && --d == 0) break; }
                if (i > 0 && t[i - 1].K == K.Word) i--;
                return Math.Max(i, 0);
            }
            while (i >= 2 && t[i - 1].Is(".") && t[i - 2].IsName) i -= 2;
            return i;
        }

        static readonly HashSet<string> StrFuncs = new HashSet<string> { "CONCAT", "UPPER", "LOWER", "LTRIM", "RTRIM", "TRIM", "REPLACE", "SUBSTR", "LEFT_", "RIGHT_", "SUSER_SNAME", "SUSER_NAME", "ORIGINAL_LOGIN", "NEWID" };

        static bool IsStr(List<Tok> t, int s, int e, Session ctx)
        {
            if (e - s == 1) return t[s].K == K.Str || (t[s].K == K.Var && ctx.IsStringVar(t[s].S));
            if (e - s > 2 && StrFuncs.Contains(t[s].U ?? "")) return true;
            if (e - s > 3 && (t[s].U == "CAST" || t[s].U == "IFNULL" || t[s].U == "COALESCE"))
            {
                for (int j = s + 2; j < e - 1; j++) if (t[j].U == "AS" && IsCharType(t[j + 1].U)) return true;
                if (t[s].U != "CAST") for (int j = s + 2; j < e - 1; j++) if (t[j].K == K.Str) return true;
            }
            return false;
        }
    }

    class SqlError : Exception
    {
        public int Number, Class = 16; public bool Fatal;
        public SqlError(int number, string msg, bool fatal = true) : base(msg) { Number = number; Fatal = fatal; }
    }
}
