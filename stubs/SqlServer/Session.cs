// Stands in for Microsoft SQL Server: a TDS endpoint that runs T-SQL on SQLite. This file: one client connection and its TDS messages.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net.Sockets;
using System.Text;
using Mono.Data.Sqlite;

namespace SqlServerStandIn
{
    /// <summary>
    /// One client connection is served here, one request at a time: TDS packets are read, each
    /// request is answered, and all data goes to a single SQLite file instead of SQL Server's own
    /// storage engine.
    /// </summary>
    class Param { public string Name; public ColType Type; public object Value; public bool Output; public List<Tok> Expr; }

    partial class Session
    {
        TcpClient client; NetworkStream ns;
        public TdsWriter W = new TdsWriter();
        int packetSize = 4096;
        public string Login, Database = "Braletix";
        public SqliteConnection Db;
        public List<string> Errors = new List<string>();
        string bulkTable; List<string> bulkCols; bool bulkKeepNulls;

        public Session(TcpClient c) { client = c; }

        public void Run()
        {
            try
            {
                ns = client.GetStream();
                byte type, status; byte[] msg;
                while (Read(out type, out status, out msg))
                {
                    if ((status & 0x18) != 0) Reset();
                    var r = new TdsReader(msg);
                    switch (type)
                    {
                        case 18: PreLogin(); break;
                        case 16: if (!Login7(msg)) { W.Send(ns, 4, packetSize); return; } break;
                        case 1: r.SkipAllHeaders(); Batch(r.UStr((msg.Length - r.Pos) / 2)); break;
                        case 3: Rpc(r); break;
                        case 14: TranManager(r); break;
                        case 7: BulkLoad(r); break;
                        case 6: W.Done(0xFD, TdsWriter.Attn, 0, 0); break;
                        default: throw new IOException("unknown TDS message " + type);
                    }
                    W.Send(ns, 4, packetSize);
                }
            }
            catch (Exception e) when (e is IOException || e is SocketException || e is ObjectDisposedException) { }
            catch (Exception e) { Console.Error.WriteLine("session: " + e); }
            finally
            {
                try { if (TranCount > 0) Sql("ROLLBACK"); } catch { }
                Db?.Dispose(); client.Close();
            }
        }

        bool Read(out byte type, out byte status, out byte[] msg)
        {
            var ms = new MemoryStream(); var h = new byte[8]; type = status = 0; msg = null;
            while (true)
            {
                if (!Fill(h, 8)) return false;
                type = h[0]; status = h[1];
                var body = new byte[(h[2] << 8 | h[3]) - 8];
                if (!Fill(body, body.Length)) return false;
                ms.Write(body, 0, body.Length);
                if ((status & 1) != 0) { msg = ms.ToArray(); return true; }
            }
        }

        bool Fill(byte[] b, int n)
        {
            for (int o = 0; o < n;) { int k = ns.Read(b, o, n - o); if (k <= 0) return false; o += k; }
            return true;
        }

        /// <summary>
        /// A connection reset here only rolls back an open transaction and clears NOCOUNT and
        /// FMTONLY. SQL Server's reset also drops temporary tables and restores the other session
        /// settings.
        /// </summary>
        void Reset()
        {
            if (TranCount > 0) { Sql("ROLLBACK"); TranCount = 0; }
            NoCount = FmtOnly = false;
        }

        public void OpenDb()
        {
            Db = new SqliteConnection("Data Source=" + Cat.DbFile + ";Version=3;");
            Db.Open();
            Sql("PRAGMA foreign_keys=ON; PRAGMA busy_timeout=30000;");
            Functions.Login = Login;
        }

        public void Sql(string sql) { using (var c = Db.CreateCommand()) { c.CommandText = sql; c.ExecuteNonQuery(); } }

        void PreLogin()
        {
            // VERSION, ENCRYPTION (not supported), INSTOPT, THREADID, MARS, terminator; then the option data
            W.Bytes(new byte[] { 0, 0, 26, 0, 6, 1, 0, 32, 0, 1, 2, 0, 33, 0, 1, 3, 0, 34, 0, 0, 4, 0, 34, 0, 1, 0xFF,
                15, 0, 0x07, 0xD0, 0, 0, 2, 0, 0 });
        }

        static string Unscramble(byte[] b, int off, int chars)
        {
            var r = new byte[chars * 2];
            for (int i = 0; i < r.Length; i++) { int x = b[off + i] ^ 0xA5; r[i] = (byte)((x << 4 | x >> 4) & 0xFF); }
            return Encoding.Unicode.GetString(r);
        }

        bool Login7(byte[] p)
        {
            Func<int, int> off = o => BitConverter.ToUInt16(p, o);
            Func<int, string> field = o => Encoding.Unicode.GetString(p, off(o), off(o + 2) * 2);
            packetSize = Math.Max(512, Math.Min(32767, BitConverter.ToInt32(p, 8)));
            string user = field(40), pwd = Unscramble(p, off(44), off(46)), db = field(68);
            string newPwd = (p[27] & 1) != 0 ? Unscramble(p, off(86), off(88)) : null;
            LoginRec rec;
            lock (Cat.Lock) Cat.Logins.TryGetValue(user, out rec);
            if (rec == null || rec.Password != pwd) return Fail(18456, "Login failed for user '" + user + "'.");
            if (newPwd != null) { rec.Password = newPwd; rec.MustChange = false; }
            if (rec.MustChange) return Fail(18488, "Login failed for user '" + user + "'. Reason: The password of the account must be changed.");
            Login = rec.Name;
            // The requested database name is only recorded, and the same SQLite file is opened
            // whatever the name is. SQL Server instead fails the login with error 4060 when that
            // database does not exist.
            if (!string.IsNullOrEmpty(db)) Database = db;
            OpenDb();
            W.EnvChange(1, Database, "master");
            W.EnvChangeBin(7, T.Collation, new byte[0]);
            W.EnvChange(2, "us_english", "");
            W.LoginAck();
            W.EnvChange(4, packetSize.ToString(), packetSize.ToString());
            W.Done(0xFD, 0, 0, 0);
            return true;
        }

        bool Fail(int number, string msg)
        {
            W.Message(true, number, 1, 14, msg, "", 1);
            W.Done(0xFD, TdsWriter.Error, 0, 0);
            return false;
        }

        // A SQL batch from the client: statements, or the "insert bulk" that precedes a bulk load.
        public void Batch(string sql)
        {
            doneTok = 0xFD;
            var toks = TSql.Tokenize(sql);
            if (toks.Count > 2 && toks[0].U == "INSERT" && toks[1].U == "BULK") InsertBulk(toks);
            else Top(() => Exec(TSql.Parse(toks)), null);
            W.Done(0xFD, 0, 0, 0);
        }

        // Runs a top-level request; a batch-aborting error ends it with its ERROR token.
        void Top(Action run, string proc)
        {
            try { run(); }
            catch (SqlError e) { Error(e, proc); }
            catch (SqliteException e) { Error(MapError(e, null, null), proc); }
            catch (Exception e) when (e is FormatException || e is InvalidCastException || e is OverflowException || e is NotSupportedException)
            { Error(new SqlError(8114, "Error converting data type: " + e.Message), proc); }
            finally { returning = false; }
        }

        public void Error(SqlError e, string proc)
        {
            LastError = e.Number;
            Errors.Add(e.Number + ": " + e.Message);
            W.Message(true, e.Number, 1, e.Class, e.Message, proc ?? "", 1);
        }

        void Rpc(TdsReader r)
        {
            r.SkipAllHeaders();
            while (r.More)
            {
                int nl = r.UShort(); string name;
                // Only procedure id 10 gets its real name here. SQL Server also maps the other
                // well-known ids, such as 12 to sp_execute, but here those arrive as sp_procid_
                // names.
                if (nl == 0xFFFF) { int id = r.UShort(); name = id == 10 ? "sp_executesql" : "sp_procid_" + id; }
                else name = r.UStr(nl);
                r.UShort();
                var ps = new List<Param>();
                while (r.More && r.B[r.Pos] != 0x80 && r.B[r.Pos] != 0xFF)
                {
                    var p = new Param { Name = r.BVarChar() }; p.Output = (r.Byte() & 1) != 0;
                    p.Type = r.TypeInfo(); p.Value = ToDb(r.Value(p.Type));
                    ps.Add(p);
                }
                bool more = r.More; if (more) r.Pos++;
                doneTok = 0xFF; int status = 0; int errs = Errors.Count;
                Top(() => status = CallProc(name, ps), name);
                W.Byte(0x79); W.Int(status);
                for (int i = 0; i < ps.Count; i++)
                    if (ps[i].Output) { var c = Writable(ps[i].Type); W.ReturnValue(i, ps[i].Name, c, ps[i].Value); }
                W.Done(0xFE, (more ? TdsWriter.More : 0) | (Errors.Count > errs ? TdsWriter.Error : 0), 0, 0);
            }
        }

        static ColType Writable(ColType c)
        {
            switch (c.Tds)
            {
                case T.Int1: return new ColType(T.IntN, 1);
                case T.Int2: return new ColType(T.IntN, 2);
                case T.Int4: return ColType.Int;
                case T.Int8: return ColType.BigInt;
                case T.BitF: return ColType.Bit;
                case T.Flt4: case T.Flt8: return new ColType(T.FltN, c.Len);
                case T.Money: case T.Money4: case T.MoneyN: return new ColType(T.MoneyN, 8);
                // Every date and time output parameter comes back as datetime. This loses the
                // extra fractional precision, the offset or the time-only form that SQL Server
                // keeps by returning the declared type.
                case T.DateTim4: case T.DateTimeF: case T.DateTimeN: case T.DateTime2N: case T.DateTimeOffsetN: case T.TimeN: return ColType.DateTime;
                case T.NChar: return new ColType(T.NVarChar, c.Len);
                case T.Char: return new ColType(T.VarChar, c.Len);
                case T.Binary: return new ColType(T.VarBinary, c.Len);
                case T.Null: return ColType.Int;
                default: return c;
            }
        }

        // Transaction manager request: begin, commit, rollback, save.
        void TranManager(TdsReader r)
        {
            r.SkipAllHeaders();
            int req = r.UShort();
            try
            {
                switch (req)
                {
                    case 5: BeginTran(); break;
                    case 7: case 8:
                        {
                            string name = r.BVarChar();
                            if (TranCount == 0) throw new SqlError(req == 7 ? 3902 : 3903, "The " + (req == 7 ? "COMMIT" : "ROLLBACK") + " TRANSACTION request has no corresponding BEGIN TRANSACTION.");
                            if (req == 8 && name.Length > 0) Sql("ROLLBACK TO \"" + name + "\"");
                            else if (req == 7) { TranCount = 1; CommitTran(); }
                            else RollbackTran();
                            if (r.More && (r.Byte() & 1) != 0) BeginTran();
                            break;
                        }
                    case 9: Sql("SAVEPOINT \"" + r.BVarChar() + "\""); break;
                    default: throw new SqlError(8509, "Transaction manager request " + req + " is not supported by the stand-in.");
                }
            }
            catch (SqlError e) { Error(e, null); }
            W.Done(0xFD, 0, 0, 0);
        }

        public int TranCount; long tranId;
        public void BeginTran()
        {
            if (TranCount++ > 0) return;
            Sql("BEGIN IMMEDIATE"); tranId++; // takes the write lock now, so parallel writers wait instead of failing
            W.EnvChangeBin(8, BitConverter.GetBytes(tranId), new byte[0]);
        }
        public void CommitTran()
        {
            if (TranCount == 0) throw new SqlError(3902, "The COMMIT TRANSACTION request has no corresponding BEGIN TRANSACTION.");
            if (--TranCount > 0) return;
            Sql("COMMIT");
            W.EnvChangeBin(9, new byte[0], BitConverter.GetBytes(tranId));
        }
        public void RollbackTran()
        {
            if (TranCount == 0) throw new SqlError(3903, "The ROLLBACK TRANSACTION request has no corresponding BEGIN TRANSACTION.");
            TranCount = 0; Sql("ROLLBACK");
            W.EnvChangeBin(10, new byte[0], BitConverter.GetBytes(tranId));
        }

        // "insert bulk t ([a] Int, [b] NVarChar(50) COLLATE ...) with (KEEP_NULLS)" announces a bulk load of these columns.
        void InsertBulk(List<Tok> t)
        {
            int open = t.FindIndex(x => x.Is("("));
            bulkTable = t[open - 1].S; bulkCols = new List<string>();
            int close = TSql.Close(t, open);
            for (int i = open + 1; i < close; i++)
            {
                if (bulkCols.Count == 0 || t[i - 1].Is(",")) bulkCols.Add(t[i].S);
                if (t[i].Is("(")) i = TSql.Close(t, i);
            }
            bulkKeepNulls = t.Skip(close).Any(x => x.U == "KEEP_NULLS");
        }

        void BulkLoad(TdsReader r)
        {
            var types = new List<ColType>(); var names = new List<string>(); long n = 0;
            try
            {
                if (bulkTable == null) throw new SqlError(4804, "Bulk load data was received without an INSERT BULK statement.");
                while (r.More)
                {
                    int tok = r.Byte();
                    if (tok == 0x81)
                    {
                        int cnt = r.UShort();
                        for (int i = 0; i < cnt; i++)
                        {
                            r.UInt(); r.UShort(); types.Add(r.TypeInfo()); names.Add(r.BVarChar());
                        }
                        Sql("SAVEPOINT bulk");
                    }
                    else if (tok == 0xD1)
                    {
                        var vals = types.Select(c => ToDb(r.Value(c))).ToList();
                        var use = Enumerable.Range(0, vals.Count).Where(i => bulkKeepNulls || !(vals[i] is DBNull)).ToList();
                        using (var cmd = Db.CreateCommand())
                        {
                            cmd.CommandText = "INSERT INTO \"" + bulkTable + "\" (" + string.Join(",", use.Select(i => "\"" + names[i] + "\"")) + ") " +
                                (use.Count == 0 ? "DEFAULT VALUES" : "VALUES (" + string.Join(",", use.Select(i => "@b" + i)) + ")");
                            foreach (int i in use) cmd.Parameters.Add(new SqliteParameter("@b" + i, vals[i]));
                            try { cmd.ExecuteNonQuery(); }
                            catch (SqliteException e) { Target = bulkTable; throw MapError(e, "INSERT", cmd); }
                        }
                        n++;
                    }
                    else break;
                }
                Sql("RELEASE bulk");
                W.Done(0xFD, TdsWriter.Count, 0, n);
            }
            catch (SqlError e)
            {
                try { Sql("ROLLBACK TO bulk"); Sql("RELEASE bulk"); } catch (SqliteException) { }
                Error(e, null); W.Done(0xFD, TdsWriter.Error, 0, 0);
            }
            bulkTable = null;
        }

        // Values from TDS become SQLite values: integers, reals, text (datetime as ISO text, GUID in canonical form) and blobs.
        public static object ToDb(object v)
        {
            if (v == null || v is DBNull) return DBNull.Value;
            if (v is bool) return (bool)v ? 1L : 0L;
            if (v is byte || v is short || v is int || v is long) return Convert.ToInt64(v);
            if (v is float || v is double || v is decimal) return Convert.ToDouble(v);
            // Date values are cut to milliseconds here, while SQL Server's datetime2 keeps seven
            // fractional digits.
            if (v is DateTime) return ((DateTime)v).ToString("yyyy-MM-dd HH:mm:ss.fff", T.Inv);
            if (v is Guid) return v.ToString();
            return v;
        }
    }
}
