// Stands in for Microsoft SQL Server: a TDS endpoint that runs T-SQL on SQLite. This file: TDS packets, tokens and typed values.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Net.Sockets;
using System.Text;

namespace SqlServerStandIn
{
    // A column or parameter type as TDS describes it.
    class ColType
    {
        public byte Tds;      // nullable TDS type byte (INTN, NVARCHAR, ...)
        public int Len;       // byte length; 0xFFFF for (max)
        public byte Prec, Scale;
        public bool Plp { get { return Len == 0xFFFF && (Tds == T.NVarChar || Tds == T.VarChar || Tds == T.VarBinary || Tds == T.NChar || Tds == T.Char || Tds == T.Binary); } }
        public bool IsText { get { return Tds == T.NVarChar || Tds == T.VarChar || Tds == T.NChar || Tds == T.Char; } }
        public ColType(byte tds, int len, byte prec = 0, byte scale = 0) { Tds = tds; Len = len; Prec = prec; Scale = scale; }

        public static readonly ColType Int = new ColType(T.IntN, 4), BigInt = new ColType(T.IntN, 8), Bit = new ColType(T.BitN, 1),
            Float = new ColType(T.FltN, 8), DateTime = new ColType(T.DateTimeN, 8), Guid = new ColType(T.Guid, 16),
            NVarChar = new ColType(T.NVarChar, 8000), NVarMax = new ColType(T.NVarChar, 0xFFFF), VarBinMax = new ColType(T.VarBinary, 0xFFFF);

        // Maps a declared T-SQL type ("nvarchar(50)", "decimal(18,2)", "uniqueidentifier") to its TDS type; null if unknown.
        public static ColType FromDecl(string decl)
        {
            if (string.IsNullOrEmpty(decl)) return null;
            string d = decl.Trim().ToLowerInvariant(), b = d, a1 = null, a2 = null;
            int p = d.IndexOf('(');
            if (p >= 0)
            {
                b = d.Substring(0, p).Trim();
                var args = d.Substring(p + 1).TrimEnd(')', ' ').Split(',');
                a1 = args[0].Trim(); if (args.Length > 1) a2 = args[1].Trim();
            }
            int n = 0; bool max = a1 == "max" || a1 == "-1" || (int.TryParse(a1, out n) && n > 8000);
            if (a1 != null && !max) int.TryParse(a1, out n);
            switch (b)
            {
                case "int": case "integer": return Int;
                case "bigint": return BigInt;
                case "smallint": return new ColType(T.IntN, 2);
                case "tinyint": return new ColType(T.IntN, 1);
                case "bit": case "boolean": return Bit;
                case "decimal": case "numeric":
                    return new ColType(T.DecimalN, 17, (byte)(a1 == null ? 18 : int.Parse(a1)), (byte)(a2 == null ? 0 : int.Parse(a2)));
                // smallmoney also gets the 8-byte MONEYN length here, whereas SQL Server describes
                // smallmoney columns with length 4.
                case "money": case "smallmoney": return new ColType(T.MoneyN, 8);
                case "float": case "double": return Float;
                case "real": return new ColType(T.FltN, 4);
                // smalldatetime, datetime2 and datetimeoffset are all described as the 8-byte
                // DATETIMEN type in this stub. Clients therefore see datetime precision and no
                // offset, unlike SQL Server, which describes smalldatetime with length 4 and
                // datetime2 and datetimeoffset as their own types.
                case "datetime": case "smalldatetime": case "datetime2": case "datetimeoffset": return DateTime;
                case "date": return new ColType(T.DateN, 3);
                case "uniqueidentifier": return Guid;
                case "nvarchar": case "nchar": case "sysname":
                    return b == "sysname" ? new ColType(T.NVarChar, 256) : max ? NVarMax : new ColType(T.NVarChar, Math.Max(n, 1) * 2);
                // xml columns are described as nvarchar(max) here, where SQL Server sends its own
                // XML type.
                case "ntext": case "xml": return NVarMax;
                case "varchar": case "char": return max ? new ColType(T.VarChar, 0xFFFF) : new ColType(T.VarChar, Math.Max(n, 1));
                case "text": return new ColType(T.VarChar, 0xFFFF);
                case "varbinary": case "binary": return max ? VarBinMax : new ColType(T.VarBinary, Math.Max(n, 1));
                case "image": case "blob": return VarBinMax;
                case "timestamp": case "rowversion": return new ColType(T.VarBinary, 8);
                default: return null;
            }
        }
    }

    static class T
    {
        public const byte Null = 0x1F, Int1 = 0x30, BitF = 0x32, Int2 = 0x34, Int4 = 0x38, DateTim4 = 0x3A, Flt4 = 0x3B, Money = 0x3C,
            DateTimeF = 0x3D, Flt8 = 0x3E, Money4 = 0x7A, Int8 = 0x7F, Guid = 0x24, IntN = 0x26, DateN = 0x28, TimeN = 0x29,
            DateTime2N = 0x2A, DateTimeOffsetN = 0x2B, BitN = 0x68, DecimalN = 0x6A, NumericN = 0x6C, FltN = 0x6D, MoneyN = 0x6E,
            DateTimeN = 0x6F, VarBinary = 0xA5, VarChar = 0xA7, Binary = 0xAD, Char = 0xAF, NVarChar = 0xE7, NChar = 0xEF, Xml = 0xF1;
        public static readonly byte[] Collation = { 0x09, 0x04, 0xD0, 0x00, 0x34 }; // SQL_Latin1_General_CP1_CI_AS
        public static readonly Encoding Ansi = Encoding.GetEncoding(1252);
        public static readonly DateTime Base1900 = new DateTime(1900, 1, 1);
        public static readonly CultureInfo Inv = CultureInfo.InvariantCulture;

        public static DateTime ToDate(object v)
        {
            if (v is DateTime) return (DateTime)v;
            return System.DateTime.Parse(Convert.ToString(v, Inv), Inv, DateTimeStyles.AllowWhiteSpaces);
        }

        public static System.Guid ToGuid(object v)
        {
            if (v is System.Guid) return (System.Guid)v;
            var b = v as byte[];
            return b != null && b.Length == 16 ? new System.Guid(b) : new System.Guid(Convert.ToString(v, Inv));
        }
    }

    // Reads the payload of one TDS message.
    class TdsReader
    {
        public byte[] B; public int Pos;
        public TdsReader(byte[] b) { B = b; }
        public bool More { get { return Pos < B.Length; } }
        public byte Byte() { return B[Pos++]; }
        public ushort UShort() { Pos += 2; return BitConverter.ToUInt16(B, Pos - 2); }
        public int Int() { Pos += 4; return BitConverter.ToInt32(B, Pos - 4); }
        public uint UInt() { Pos += 4; return BitConverter.ToUInt32(B, Pos - 4); }
        public long Long() { Pos += 8; return BitConverter.ToInt64(B, Pos - 8); }
        public byte[] Bytes(int n) { var r = new byte[n]; Buffer.BlockCopy(B, Pos, r, 0, n); Pos += n; return r; }
        public string UStr(int chars) { Pos += chars * 2; return Encoding.Unicode.GetString(B, Pos - chars * 2, chars * 2); }
        public string BVarChar() { return UStr(Byte()); }
        public void SkipAllHeaders() { int n = Int(); Pos += n - 4; }

        public ColType TypeInfo()
        {
            byte t = Byte();
            switch (t)
            {
                case T.Null: return new ColType(t, 0);
                case T.Int1: case T.BitF: return new ColType(t, 1);
                case T.Int2: return new ColType(t, 2);
                case T.Int4: case T.DateTim4: case T.Flt4: case T.Money4: return new ColType(t, 4);
                case T.Money: case T.DateTimeF: case T.Flt8: case T.Int8: return new ColType(t, 8);
                case T.Guid: case T.IntN: case T.BitN: case T.FltN: case T.MoneyN: case T.DateTimeN: return new ColType(t, Byte());
                case T.DecimalN: case T.NumericN: { int l = Byte(); byte p = Byte(); return new ColType(T.DecimalN, l, p, Byte()); }
                case T.DateN: return new ColType(t, 3);
                case T.TimeN: case T.DateTime2N: case T.DateTimeOffsetN: return new ColType(t, 0, 0, Byte());
                case T.VarChar: case T.Char: case T.NVarChar: case T.NChar: { var c = new ColType(t, UShort()); Pos += 5; return c; }
                case T.VarBinary: case T.Binary: return new ColType(t, UShort());
                // An incoming XML parameter has its optional schema information skipped and is
                // read back as nvarchar(max), so any schema binding is lost.
                case T.Xml: { if (Byte() != 0) { BVarChar(); BVarChar(); UStr(UShort()); } return new ColType(T.NVarChar, 0xFFFF); }
                // Types outside this switch, such as sql_variant, user-defined types and
                // table-valued parameters, throw here, while SQL Server accepts them as
                // parameters.
                default: throw new NotSupportedException("TDS type 0x" + t.ToString("X2") + " is not supported by the stand-in");
            }
        }

        // Reads one value of the given type; returns null for NULL. Values come back as long, double, decimal, bool, DateTime, Guid, string or byte[].
        public object Value(ColType c)
        {
            switch (c.Tds)
            {
                case T.Null: return null;
                case T.Int1: return (long)Byte();
                case T.BitF: return Byte() != 0;
                case T.Int2: return (long)(short)UShort();
                case T.Int4: return (long)Int();
                case T.Int8: return Long();
                case T.Flt4: Pos += 4; return (double)BitConverter.ToSingle(B, Pos - 4);
                case T.Flt8: Pos += 8; return BitConverter.ToDouble(B, Pos - 8);
                case T.Money4: return Int() / 10000m;
                case T.Money: { long hi = Int(); uint lo = UInt(); return ((hi << 32) | lo) / 10000m; }
                case T.DateTim4: { int days = UShort(); int mins = UShort(); return T.Base1900.AddDays(days).AddMinutes(mins); }
                case T.DateTimeF: return DateTime8();
            }
            if (c.Plp)
            {
                ulong total = (ulong)Long();
                if (total == ulong.MaxValue) return null;
                var ms = new MemoryStream();
                for (int n = Int(); n != 0; n = Int()) { ms.Write(B, Pos, n); Pos += n; }
                return Decode(c, ms.ToArray());
            }
            if (c.Tds == T.VarChar || c.Tds == T.Char || c.Tds == T.NVarChar || c.Tds == T.NChar || c.Tds == T.VarBinary || c.Tds == T.Binary)
            {
                int n = UShort();
                return n == 0xFFFF ? null : Decode(c, Bytes(n));
            }
            int len = Byte();
            if (len == 0) return null;
            switch (c.Tds)
            {
                case T.IntN: return len == 1 ? Byte() : len == 2 ? (short)UShort() : len == 4 ? Int() : Long();
                case T.BitN: return Byte() != 0;
                case T.FltN: if (len == 4) { Pos += 4; return (double)BitConverter.ToSingle(B, Pos - 4); } Pos += 8; return BitConverter.ToDouble(B, Pos - 8);
                case T.MoneyN: if (len == 4) return Int() / 10000m; { long hi = Int(); uint lo = UInt(); return ((hi << 32) | lo) / 10000m; }
                case T.DateTimeN: if (len == 4) { int days = UShort(); int mins = UShort(); return T.Base1900.AddDays(days).AddMinutes(mins); } return DateTime8();
                case T.Guid: return new Guid(Bytes(16));
                case T.DateN: return Date3();
                case T.DecimalN:
                    {
                        bool pos = Byte() == 1; int n = (len - 1) / 4; var ints = new int[4];
                        for (int i = 0; i < n; i++) ints[i] = Int();
                        if (ints[3] != 0) throw new OverflowException("Arithmetic overflow error converting numeric to data type numeric.");
                        return new decimal(ints[0], ints[1], ints[2], !pos, c.Scale);
                    }
                case T.TimeN: case T.DateTime2N: case T.DateTimeOffsetN:
                    {
                        int tl = c.Scale <= 2 ? 3 : c.Scale <= 4 ? 4 : 5; long ticks = 0;
                        for (int i = 0; i < tl; i++) ticks |= (long)Byte() << (8 * i);
                        ticks *= (long)Math.Pow(10, 7 - c.Scale);
                        if (c.Tds == T.TimeN) return T.Base1900.AddTicks(ticks);
                        var d = Date3().AddTicks(ticks);
                        if (c.Tds == T.DateTimeOffsetN) d = d.AddMinutes((short)UShort());
                        return d;
                    }
            }
            throw new NotSupportedException("TDS type 0x" + c.Tds.ToString("X2"));
        }

        DateTime DateTime8() { int days = Int(); uint ticks = UInt(); return T.Base1900.AddDays(days).AddMilliseconds(Math.Round(ticks * 10 / 3.0)); }
        DateTime Date3() { int d = Byte() | Byte() << 8 | Byte() << 16; return DateTime.MinValue.AddDays(d); }

        static object Decode(ColType c, byte[] raw)
        {
            if (c.Tds == T.NVarChar || c.Tds == T.NChar) return Encoding.Unicode.GetString(raw);
            if (c.Tds == T.VarChar || c.Tds == T.Char) return T.Ansi.GetString(raw);
            return raw;
        }
    }

    // Builds a response as a token stream and sends it in packets of the negotiated size.
    class TdsWriter
    {
        public MemoryStream S = new MemoryStream();
        public void Byte(int b) { S.WriteByte((byte)b); }
        public void UShort(int v) { Byte(v); Byte(v >> 8); }
        public void Int(int v) { S.Write(BitConverter.GetBytes(v), 0, 4); }
        public void Long(long v) { S.Write(BitConverter.GetBytes(v), 0, 8); }
        public void Bytes(byte[] b) { S.Write(b, 0, b.Length); }
        public void UStr(string s) { Bytes(Encoding.Unicode.GetBytes(s)); }
        public void BVarChar(string s) { s = s ?? ""; Byte(s.Length); UStr(s); }
        public void USVarChar(string s) { s = s ?? ""; UShort(s.Length); UStr(s); }

        public void Send(NetworkStream ns, byte type, int packetSize)
        {
            byte[] data = S.ToArray(); int max = packetSize - 8, off = 0, id = 1;
            do
            {
                int n = Math.Min(max, data.Length - off);
                var pk = new byte[n + 8];
                pk[0] = type; pk[1] = (byte)(off + n >= data.Length ? 1 : 0);
                pk[2] = (byte)((n + 8) >> 8); pk[3] = (byte)(n + 8); pk[6] = (byte)id++;
                Buffer.BlockCopy(data, off, pk, 8, n);
                ns.Write(pk, 0, pk.Length);
                off += n;
            } while (off < data.Length);
            ns.Flush();
            S.SetLength(0);
        }

        public void EnvChange(int type, string nv, string ov) { var w = new TdsWriter(); w.Byte(type); w.BVarChar(nv); w.BVarChar(ov); Token(0xE3, w); }
        public void EnvChangeBin(int type, byte[] nv, byte[] ov) { var w = new TdsWriter(); w.Byte(type); w.Byte(nv.Length); w.Bytes(nv); w.Byte(ov.Length); w.Bytes(ov); Token(0xE3, w); }
        void Token(int tok, TdsWriter body) { Byte(tok); UShort((int)body.S.Length); Bytes(body.S.ToArray()); }

        public void LoginAck()
        {
            var w = new TdsWriter(); w.Byte(1); w.Bytes(new byte[] { 0x74, 0, 0, 4 });
            // The TDS and server version bytes are fixed whatever the client asked for at login,
            // while SQL Server negotiates the TDS version with the client.
            w.BVarChar("Microsoft SQL Server"); w.Bytes(new byte[] { 15, 0, 0x07, 0xD0 });
            Token(0xAD, w);
        }

        public void Message(bool error, int number, int state, int cls, string msg, string proc, int line)
        {
            var w = new TdsWriter(); w.Int(number); w.Byte(state); w.Byte(cls); w.USVarChar(msg);
            // The server name in every message is fixed, where SQL Server puts its own instance
            // name.
            w.BVarChar("SQLSTANDIN"); w.BVarChar(proc); w.Int(line);
            Token(error ? 0xAA : 0xAB, w);
        }

        public const int More = 1, Error = 2, Count = 0x10, Attn = 0x20;
        public const int CmdSelect = 0xC1, CmdInsert = 0xC3, CmdDelete = 0xC4, CmdUpdate = 0xC5;
        public void Done(int token, int status, int curCmd, long count) { Byte(token); UShort(status); UShort(curCmd); Long(count); }

        public void TypeInfo(ColType c)
        {
            Byte(c.Tds);
            switch (c.Tds)
            {
                // DECIMALN metadata always gives length 17 whatever the precision, while SQL
                // Server uses 5, 9, 13 or 17 by precision. The value writer matches this by always
                // sending a sign byte and four 32-bit words.
                case T.DecimalN: Byte(17); Byte(c.Prec); Byte(c.Scale); break;
                case T.DateN: break;
                case T.NVarChar: case T.VarChar: UShort(c.Len); Bytes(T.Collation); break;
                case T.VarBinary: UShort(c.Len); break;
                default: Byte(c.Len); break;
            }
        }

        public void ColMetadata(IList<string> names, IList<ColType> types)
        {
            Byte(0x81); UShort(names.Count);
            for (int i = 0; i < names.Count; i++) { Int(0); UShort(0x09); TypeInfo(types[i]); BVarChar(names[i]); }
        }

        public void ReturnValue(int ordinal, string name, ColType c, object v)
        {
            Byte(0xAC); UShort(ordinal); BVarChar(name); Byte(1); Int(0); UShort(1); TypeInfo(c); Value(c, v);
        }

        // Writes one value converted to the column type; null or DBNull as NULL.
        public void Value(ColType c, object v)
        {
            if (v is DBNull) v = null;
            switch (c.Tds)
            {
                case T.IntN:
                    if (v == null) { Byte(0); return; }
                    long l = v is bool ? ((bool)v ? 1 : 0) : v is string ? long.Parse((string)v, T.Inv) : Convert.ToInt64(v, T.Inv);
                    Byte(c.Len);
                    if (c.Len == 1) Byte((int)l); else if (c.Len == 2) UShort((int)l); else if (c.Len == 4) Int((int)l); else Long(l);
                    return;
                case T.BitN:
                    if (v == null) { Byte(0); return; }
                    Byte(1); Byte(v is bool ? ((bool)v ? 1 : 0) : v is string ? (((string)v).ToLowerInvariant() == "true" || (string)v == "1" ? 1 : 0) : Convert.ToInt64(v, T.Inv) != 0 ? 1 : 0);
                    return;
                case T.FltN:
                    if (v == null) { Byte(0); return; }
                    Byte(c.Len);
                    if (c.Len == 4) Bytes(BitConverter.GetBytes(Convert.ToSingle(v, T.Inv))); else Bytes(BitConverter.GetBytes(Convert.ToDouble(v, T.Inv)));
                    return;
                case T.DecimalN:
                    {
                        if (v == null) { Byte(0); return; }
                        decimal d = Math.Round(Convert.ToDecimal(v, T.Inv), c.Scale, MidpointRounding.AwayFromZero);
                        int[] bits = decimal.GetBits(decimal.Truncate(Math.Abs(d) * (decimal)Math.Pow(10, c.Scale)));
                        Byte(17); Byte(d < 0 ? 0 : 1); Int(bits[0]); Int(bits[1]); Int(bits[2]); Int(0);
                        return;
                    }
                case T.MoneyN:
                    {
                        if (v == null) { Byte(0); return; }
                        long m = (long)Math.Round(Convert.ToDecimal(v, T.Inv) * 10000m);
                        Byte(8); Int((int)(m >> 32)); Int((int)m);
                        return;
                    }
                case T.DateTimeN:
                    {
                        if (v == null) { Byte(0); return; }
                        DateTime d = T.ToDate(v);
                        int days = (int)Math.Floor((d - T.Base1900).TotalDays);
                        long ticks = (long)Math.Round((d - T.Base1900.AddDays(days)).Ticks / 10000.0 * 0.3);
                        if (ticks >= 300L * 86400) { days++; ticks = 0; }
                        Byte(8); Int(days); Int((int)ticks);
                        return;
                    }
                case T.DateN:
                    {
                        if (v == null) { Byte(0); return; }
                        int days = (int)(T.ToDate(v).Date - DateTime.MinValue).TotalDays;
                        Byte(3); Byte(days); Byte(days >> 8); Byte(days >> 16);
                        return;
                    }
                case T.Guid:
                    if (v == null) { Byte(0); return; }
                    Byte(16); Bytes(T.ToGuid(v).ToByteArray());
                    return;
            }
            byte[] raw = null;
            if (v != null)
            {
                if (c.Tds == T.VarBinary) raw = v as byte[] ?? Encoding.UTF8.GetBytes(Str(v));
                else
                {
                    string s = v is byte[] ? Encoding.UTF8.GetString((byte[])v) : Str(v);
                    raw = c.Tds == T.NVarChar ? Encoding.Unicode.GetBytes(s) : T.Ansi.GetBytes(s);
                }
            }
            if (c.Len == 0xFFFF)
            {
                if (raw == null) { Long(-1); return; }
                Long(raw.Length);
                if (raw.Length > 0) { Int(raw.Length); Bytes(raw); }
                Int(0);
            }
            else if (raw == null) UShort(0xFFFF);
            else { UShort(raw.Length); Bytes(raw); }
        }

        public static string Str(object v)
        {
            if (v is DateTime) return ((DateTime)v).ToString("yyyy-MM-dd HH:mm:ss.fff", T.Inv);
            if (v is bool) return (bool)v ? "1" : "0";
            if (v is Guid) return v.ToString().ToUpperInvariant();
            return Convert.ToString(v, T.Inv);
        }
    }
}
