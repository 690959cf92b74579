// Stands in for Microsoft SQL Server: a TDS endpoint that runs T-SQL on SQLite. This file: start-up, the catalog and the SQLite functions.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Threading;
using Mono.Data.Sqlite;

namespace SqlServerStandIn
{
    /// <summary>
    /// Starts the server. It can watch a parent process and exit when that process ends, and it
    /// clears database files left by dead runs. It then registers the missing built-in functions
    /// with SQLite and runs the batches of the given .sql files, ordered by file name, through a
    /// loader session, stopping with exit code 1 at the first batch that reports an error. After
    /// that it accepts TCP connections and serves each one on its own background thread with a new
    /// Session. Functions reads the caller's login from a thread-static field.
    /// </summary>
    static class Program
    {
        // SqlServer.exe <address> <port> <db folder or .sql file>... [--parent <pid>]  (with --parent it ends when that process ends)
        static int Main(string[] args)
        {
            int pa = Array.IndexOf(args, "--parent");
            if (pa >= 0)
            {
                int parent = int.Parse(args[pa + 1]);
                args = args.Where((a, i) => i != pa && i != pa + 1).ToArray();
                new Thread(() => { while (true) { Thread.Sleep(1000); if (!Alive(parent)) Environment.Exit(0); } }) { IsBackground = true }.Start();
            }
            if (args.Length < 3) { Console.Error.WriteLine("usage: SqlServer.exe <address> <port> <db folder or .sql files> [--parent <pid>]"); return 2; }
            foreach (var f in Directory.GetFiles(Path.GetTempPath(), "sqlserver-standin-*.db")) // left by stand-ins that were killed
            {
                int pid;
                if (int.TryParse(Path.GetFileNameWithoutExtension(f).Substring(18), out pid) && !Alive(pid)) { Cat.DbFile = f; Cat.DeleteFiles(); }
            }
            Cat.DbFile = Path.Combine(Path.GetTempPath(), "sqlserver-standin-" + System.Diagnostics.Process.GetCurrentProcess().Id + ".db");
            Cat.DeleteFiles();
            AppDomain.CurrentDomain.ProcessExit += (s, e) => Cat.DeleteFiles();
            foreach (var t in typeof(Functions).GetNestedTypes()) SqliteFunction.RegisterFunction(t);

            var loader = new Session(null) { Login = "sa" };
            loader.OpenDb();
            loader.CreateCatalog();
            loader.Sql("PRAGMA journal_mode=WAL");
            var files = args.Skip(2).SelectMany(a => Directory.Exists(a) ? Directory.GetFiles(a, "*.sql") : new[] { a })
                .OrderBy(f => Path.GetFileName(f), StringComparer.Ordinal);
            foreach (var f in files)
            {
                int n = 0;
                foreach (var batch in TSql.SplitGo(File.ReadAllText(f)))
                {
                    n++;
                    loader.Batch(batch);
                    loader.W.S.SetLength(0);
                    if (loader.Errors.Count > 0) { Console.Error.WriteLine(Path.GetFileName(f) + ", batch " + n + ": " + loader.Errors[0]); return 1; }
                }
            }
            loader.Db.Dispose();

            var listener = new TcpListener(IPAddress.Parse(args[0]), int.Parse(args[1]));
            listener.Start();
            Console.WriteLine("listening on " + args[0] + ":" + args[1]);
            while (true)
            {
                var c = listener.AcceptTcpClient();
                c.NoDelay = true;
                new Thread(new Session(c).Run) { IsBackground = true }.Start();
            }
        }

        static bool Alive(int pid)
        {
            try { return !System.Diagnostics.Process.GetProcessById(pid).HasExited; } catch (ArgumentException) { return false; }
        }
    }

    class LoginRec { public string Name, Password; public bool MustChange; }
    class ProcParam { public string Name; public string Decl; public ColType Type; public List<Tok> Default; public bool Output; }
    class Proc { public string Name; public List<ProcParam> Params = new List<ProcParam>(); public List<Node> Body; }
    class ViewRoute { public string Base; public Dictionary<string, string> Map = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase); public List<Tok> Where; }
    class Cons { public string Name, Kind, Table, RefTable; public string[] Cols, RefCols; }

    // What SQLite does not keep: logins, procedures, constraint names, and how to write through a view. Shared by all sessions.
    static class Cat
    {
        public static string DbFile;
        public static readonly object Lock = new object();
        static readonly StringComparer Ci = StringComparer.OrdinalIgnoreCase;
        public static Dictionary<string, LoginRec> Logins = new Dictionary<string, LoginRec>(Ci);
        public static Dictionary<string, Proc> Procs = new Dictionary<string, Proc>(Ci);
        public static Dictionary<string, ViewRoute> Views = new Dictionary<string, ViewRoute>(Ci); // null value: a view that cannot be written
        public static List<Cons> Constraints = new List<Cons>();
        public static HashSet<string> DateColumns = new HashSet<string>(Ci); // names of date/time columns, for 'yyyyMMdd' literals

        public static void DeleteFiles()
        {
            foreach (var s in new[] { "", "-wal", "-shm", "-journal" }) try { File.Delete(DbFile + s); } catch { }
        }

        public static Cons Find(string table, string kind, IEnumerable<string> cols)
        {
            var set = new HashSet<string>(cols, Ci);
            lock (Lock) return Constraints.FirstOrDefault(c => Ci.Equals(c.Table, table) && (kind == null ? c.Kind != "FK" && c.Kind != "CK" : c.Kind == kind) && set.SetEquals(c.Cols));
        }
    }

    // SQLite functions for the T-SQL built-ins it lacks.
    static class Functions
    {
        [ThreadStatic] public static string Login;
        static string Fmt(DateTime d) { return d.ToString("yyyy-MM-dd HH:mm:ss.fff", CultureInfo.InvariantCulture); }
        static DateTime D(object v) { return T.ToDate(v); }
        static bool Null(object[] a) { return a.Any(x => x == null || x is DBNull); }

        [SqliteFunction(Name = "NEWID", Arguments = 0, FuncType = FunctionType.Scalar)]
        public class NewId : SqliteFunction { public override object Invoke(object[] a) { return Guid.NewGuid().ToString(); } }
        [SqliteFunction(Name = "GETDATE", Arguments = 0, FuncType = FunctionType.Scalar)]
        public class GetDate : SqliteFunction { public override object Invoke(object[] a) { return Fmt(DateTime.Now); } }
        [SqliteFunction(Name = "SYSDATETIME", Arguments = 0, FuncType = FunctionType.Scalar)]
        public class SysDateTime : SqliteFunction { public override object Invoke(object[] a) { return Fmt(DateTime.Now); } }
        [SqliteFunction(Name = "GETUTCDATE", Arguments = 0, FuncType = FunctionType.Scalar)]
        public class GetUtcDate : SqliteFunction { public override object Invoke(object[] a) { return Fmt(DateTime.UtcNow); } }
        [SqliteFunction(Name = "SUSER_SNAME", Arguments = 0, FuncType = FunctionType.Scalar)]
        public class SuserSname : SqliteFunction { public override object Invoke(object[] a) { return Login; } }
        [SqliteFunction(Name = "SUSER_NAME", Arguments = 0, FuncType = FunctionType.Scalar)]
        public class SuserName : SqliteFunction { public override object Invoke(object[] a) { return Login; } }
        [SqliteFunction(Name = "ORIGINAL_LOGIN", Arguments = 0, FuncType = FunctionType.Scalar)]
        public class OriginalLogin : SqliteFunction { public override object Invoke(object[] a) { return Login; } }
        [SqliteFunction(Name = "LEN", Arguments = 1, FuncType = FunctionType.Scalar)]
        public class Len : SqliteFunction { public override object Invoke(object[] a) { return Null(a) ? null : (object)(long)Convert.ToString(a[0], CultureInfo.InvariantCulture).TrimEnd(' ').Length; } }
        [SqliteFunction(Name = "DATALENGTH", Arguments = 1, FuncType = FunctionType.Scalar)]
        public class DataLength : SqliteFunction
        {
            public override object Invoke(object[] a)
            {
                if (Null(a)) return null;
                if (a[0] is byte[]) return (long)((byte[])a[0]).Length;
                // DATALENGTH counts two bytes per character for any string and 8 for any other
                // non-binary value here, whereas SQL Server uses each type's own size, such as 4
                // for int and one byte per character for varchar.
                return a[0] is string ? 2L * ((string)a[0]).Length : 8L;
            }
        }
        [SqliteFunction(Name = "CONCAT", Arguments = -1, FuncType = FunctionType.Scalar)]
        public class Concat : SqliteFunction { public override object Invoke(object[] a) { return string.Concat(a.Select(x => x is DBNull ? "" : Convert.ToString(x, CultureInfo.InvariantCulture))); } }
        [SqliteFunction(Name = "CHARINDEX", Arguments = -1, FuncType = FunctionType.Scalar)]
        public class CharIndex : SqliteFunction
        {
            public override object Invoke(object[] a)
            {
                if (Null(a)) return null;
                int start = a.Length > 2 ? Math.Max(0, Convert.ToInt32(a[2]) - 1) : 0; string s = a[1].ToString();
                return start > s.Length ? 0L : (long)(s.IndexOf(a[0].ToString(), start, StringComparison.OrdinalIgnoreCase) + 1);
            }
        }
        [SqliteFunction(Name = "LEFT_", Arguments = 2, FuncType = FunctionType.Scalar)]
        public class Left : SqliteFunction { public override object Invoke(object[] a) { if (Null(a)) return null; var s = a[0].ToString(); return s.Substring(0, Math.Min(s.Length, Convert.ToInt32(a[1]))); } }
        [SqliteFunction(Name = "RIGHT_", Arguments = 2, FuncType = FunctionType.Scalar)]
        public class Right : SqliteFunction { public override object Invoke(object[] a) { if (Null(a)) return null; var s = a[0].ToString(); int n = Math.Min(s.Length, Convert.ToInt32(a[1])); return s.Substring(s.Length - n); } }
        [SqliteFunction(Name = "YEAR", Arguments = 1, FuncType = FunctionType.Scalar)]
        public class Year : SqliteFunction { public override object Invoke(object[] a) { return Null(a) ? null : (object)(long)D(a[0]).Year; } }
        [SqliteFunction(Name = "MONTH", Arguments = 1, FuncType = FunctionType.Scalar)]
        public class Month : SqliteFunction { public override object Invoke(object[] a) { return Null(a) ? null : (object)(long)D(a[0]).Month; } }
        [SqliteFunction(Name = "DAY", Arguments = 1, FuncType = FunctionType.Scalar)]
        public class Day : SqliteFunction { public override object Invoke(object[] a) { return Null(a) ? null : (object)(long)D(a[0]).Day; } }
        [SqliteFunction(Name = "DATEADD", Arguments = 3, FuncType = FunctionType.Scalar)]
        public class DateAdd : SqliteFunction
        {
            public override object Invoke(object[] a)
            {
                if (Null(a)) return null;
                var d = D(a[2]); double n = Convert.ToDouble(a[1], CultureInfo.InvariantCulture);
                switch (a[0].ToString())
                {
                    case "year": case "yy": case "yyyy": return Fmt(d.AddYears((int)n));
                    case "month": case "mm": case "m": return Fmt(d.AddMonths((int)n));
                    case "week": case "wk": return Fmt(d.AddDays(7 * n));
                    case "hour": case "hh": return Fmt(d.AddHours(n));
                    case "minute": case "mi": case "n": return Fmt(d.AddMinutes(n));
                    case "second": case "ss": case "s": return Fmt(d.AddSeconds(n));
                    case "millisecond": case "ms": return Fmt(d.AddMilliseconds(n));
                    // Units that are not listed, such as quarter, add days here, whereas SQL
                    // Server adds three months per quarter.
                    default: return Fmt(d.AddDays(n));
                }
            }
        }
        [SqliteFunction(Name = "DATEDIFF", Arguments = 3, FuncType = FunctionType.Scalar)]
        public class DateDiff : SqliteFunction
        {
            public override object Invoke(object[] a)
            {
                if (Null(a)) return null;
                DateTime x = D(a[1]), y = D(a[2]);
                switch (a[0].ToString())
                {
                    case "year": case "yy": case "yyyy": return (long)(y.Year - x.Year);
                    case "month": case "mm": case "m": return (long)((y.Year - x.Year) * 12 + y.Month - x.Month);
                    // Hour, minute and second differences are floored elapsed time here, so 10:59
                    // to 11:00 gives 0 hours, whereas SQL Server counts the boundaries crossed and
                    // gives 1.
                    case "hour": case "hh": return (long)Math.Floor((y - x).TotalHours);
                    case "minute": case "mi": case "n": return (long)Math.Floor((y - x).TotalMinutes);
                    case "second": case "ss": case "s": return (long)Math.Floor((y - x).TotalSeconds);
                    case "millisecond": case "ms": return (long)(y - x).TotalMilliseconds;
                    // Week and quarter fall through to days here, whereas SQL Server counts week
                    // or quarter boundaries.
                    default: return (long)(y.Date - x.Date).TotalDays;
                }
            }
        }
    }
}
