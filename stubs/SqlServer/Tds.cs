// Stands in for SQL Server: the TDS wire format (packets, type info, values and tokens) as the
// managed System.Data.SqlClient of Mono 6.8 speaks it (TDS 7.4, no encryption).
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Text;

namespace SqlServerStandIn
{
    /// <summary>Packet types and token values used by this stand-in.</summary>
    static class Tds
    {
        public const byte SqlBatch = 0x01, Rpc = 0x03, Reply = 0x04, Attention = 0x06, Transaction = 0x0E, Login7 = 0x10, PreLogin = 0x12;
        public const byte TokColMetadata = 0x81, TokRow = 0xD1, TokReturnStatus = 0x79, TokReturnValue = 0xAC,
            TokDone = 0xFD, TokDoneProc = 0xFE, TokDoneInProc = 0xFF, TokError = 0xAA, TokInfo = 0xAB,
            TokEnvChange = 0xE3, TokLoginAck = 0xAD;
        public const ushort DoneMore = 0x01, DoneError = 0x02, DoneInXact = 0x04, DoneCount = 0x10, DoneAttn = 0x20;
        public const ushort CmdSelect = 0xC1, CmdInsert = 0xC3, CmdDelete = 0xC4, CmdUpdate = 0xC5, CmdExec = 0xE0;

        // Type codes (TYPE_INFO)
        public const byte IntN = 0x26, BitN = 0x68, FltN = 0x6D, MoneyN = 0x6E, DateTimeN = 0x6F, DecimalN = 0x6A,
            NumericN = 0x6C, Guid = 0x24, BigVarChar = 0xA7, BigChar = 0xAF, NVarChar = 0xE7, NChar = 0xEF,
            BigVarBinary = 0xA5, BigBinary = 0xAD, Text = 0x23, NText = 0x63, Image = 0x22,
            Int1 = 0x30, Bit = 0x32, Int2 = 0x34, Int4 = 0x38, Int8 = 0x7F, Flt4 = 0x3B, Flt8 = 0x3E, DateTime = 0x3D,
            Money = 0x3C, Money4 = 0x7A, DateTim4 = 0x3A, Null = 0x1F, Date = 0x28, DateTime2 = 0x2A;

        /// <summary>Chinese_PRC_CI_AS: LCID 0x0804, case-, kana- and width-insensitive; code page 936.</summary>
        public static readonly byte[] DefaultCollation = { 0x04, 0x08, 0xD0, 0x00, 0x00 };

        public static Encoding EncodingOf(byte[] collation)
        {
            if (collation == null || collation.Length < 5) collation = DefaultCollation;
            int codePage;
            if (collation[4] != 0) codePage = 1252;
            else
            {
                int lcid = (collation[0] | collation[1] << 8 | collation[2] << 16) & 0xFFFFF;
                try { codePage = CultureInfo.GetCultureInfo(lcid).TextInfo.ANSICodePage; }
                catch (CultureNotFoundException) { codePage = lcid == 0x0804 ? 936 : 1252; }
                if (codePage == 0) codePage = 1252;
            }
            return Encoding.GetEncoding(codePage);
        }
    }

    /// <summary>The type of a parameter or column as TYPE_INFO carries it.</summary>
    sealed class TypeInfo
    {
        public byte Type;
        public int MaxLen;          // bytes; 0xFFFF marks a (max) type sent as PLP
        public byte Precision, Scale;
        public byte[] Collation;

        public bool IsPlp => MaxLen == 0xFFFF && (Type == Tds.BigVarChar || Type == Tds.NVarChar || Type == Tds.BigVarBinary);
        public bool IsChar => Type == Tds.BigVarChar || Type == Tds.BigChar || Type == Tds.NVarChar || Type == Tds.NChar || Type == Tds.Text || Type == Tds.NText;
        public bool IsUnicode => Type == Tds.NVarChar || Type == Tds.NChar || Type == Tds.NText;

        public static TypeInfo Of(byte type, int maxLen, byte precision = 0, byte scale = 0) =>
            new TypeInfo { Type = type, MaxLen = maxLen, Precision = precision, Scale = scale, Collation = Tds.DefaultCollation };

        public static TypeInfo Read(TdsReader r)
        {
            var t = new TypeInfo { Type = r.Byte() };
            switch (t.Type)
            {
                case Tds.IntN: case Tds.BitN: case Tds.FltN: case Tds.MoneyN: case Tds.DateTimeN: case Tds.Guid:
                    t.MaxLen = r.Byte(); break;
                case Tds.DecimalN: case Tds.NumericN:
                    t.MaxLen = r.Byte(); t.Precision = r.Byte(); t.Scale = r.Byte(); break;
                case Tds.BigVarChar: case Tds.BigChar: case Tds.NVarChar: case Tds.NChar:
                    t.MaxLen = r.UShort(); t.Collation = r.Bytes(5); break;
                case Tds.BigVarBinary: case Tds.BigBinary:
                    t.MaxLen = r.UShort(); break;
                case Tds.Text: case Tds.NText:
                    t.MaxLen = r.Int(); t.Collation = r.Bytes(5); break;
                case Tds.Image:
                    t.MaxLen = r.Int(); break;
                case Tds.Date: break;
                case Tds.DateTime2: t.Scale = r.Byte(); break;
                case Tds.Int1: t.MaxLen = 1; break;
                case Tds.Bit: t.MaxLen = 1; break;
                case Tds.Int2: t.MaxLen = 2; break;
                case Tds.Int4: case Tds.Flt4: case Tds.Money4: case Tds.DateTim4: t.MaxLen = 4; break;
                case Tds.Int8: case Tds.Flt8: case Tds.Money: case Tds.DateTime: t.MaxLen = 8; break;
                case Tds.Null: break;
                default: throw new NotSupportedException("TDS type 0x" + t.Type.ToString("X2") + " is not handled by the stand-in");
            }
            return t;
        }

        public void Write(TdsWriter w)
        {
            w.Byte(Type);
            switch (Type)
            {
                case Tds.IntN: case Tds.BitN: case Tds.FltN: case Tds.MoneyN: case Tds.DateTimeN: case Tds.Guid:
                    w.Byte((byte)MaxLen); break;
                case Tds.DecimalN: case Tds.NumericN:
                    w.Byte((byte)MaxLen); w.Byte(Precision); w.Byte(Scale); break;
                case Tds.BigVarChar: case Tds.BigChar: case Tds.NVarChar: case Tds.NChar:
                    w.UShort((ushort)MaxLen); w.Bytes(Collation ?? Tds.DefaultCollation); break;
                case Tds.BigVarBinary: case Tds.BigBinary:
                    w.UShort((ushort)MaxLen); break;
                default: throw new NotSupportedException("TDS type 0x" + Type.ToString("X2") + " is not written by the stand-in");
            }
        }

        /// <summary>Reads one value of this type (RPC parameter value); null for a NULL.</summary>
        public object ReadValue(TdsReader r)
        {
            switch (Type)
            {
                case Tds.Null: return null;
                case Tds.Int1: return (long)r.Byte();
                case Tds.Bit: return r.Byte() != 0;
                case Tds.Int2: return (long)(short)r.UShort();
                case Tds.Int4: return (long)r.Int();
                case Tds.Int8: return r.Long();
                case Tds.Flt4: return (double)BitConverter.Int32BitsToSingle(r.Int());
                case Tds.Flt8: return BitConverter.Int64BitsToDouble(r.Long());
                case Tds.DateTime: return ReadDateTime(r, 8);
                case Tds.DateTim4: return ReadDateTime(r, 4);
                case Tds.Money: return ReadMoney(r, 8);
                case Tds.Money4: return ReadMoney(r, 4);
                case Tds.Date: { int n = r.Byte(); if (n == 0) return null; var b = r.Bytes(3); return new System.DateTime(1, 1, 1).AddDays(b[0] | b[1] << 8 | b[2] << 16); }
            }
            if (IsPlp) return ReadPlp(r);
            switch (Type)
            {
                case Tds.IntN:
                    {
                        int n = r.Byte();
                        switch (n) { case 0: return null; case 1: return (long)r.Byte(); case 2: return (long)(short)r.UShort(); case 4: return (long)r.Int(); default: return r.Long(); }
                    }
                case Tds.BitN: { int n = r.Byte(); return n == 0 ? null : (object)(r.Byte() != 0); }
                case Tds.FltN:
                    {
                        int n = r.Byte();
                        if (n == 0) return null;
                        return n == 4 ? (double)BitConverter.Int32BitsToSingle(r.Int()) : BitConverter.Int64BitsToDouble(r.Long());
                    }
                case Tds.MoneyN: { int n = r.Byte(); return n == 0 ? null : ReadMoney(r, n); }
                case Tds.DateTimeN: { int n = r.Byte(); return n == 0 ? null : ReadDateTime(r, n); }
                case Tds.Guid: { int n = r.Byte(); return n == 0 ? null : (object)new System.Guid(r.Bytes(16)); }
                case Tds.DecimalN: case Tds.NumericN:
                    {
                        int n = r.Byte();
                        if (n == 0) return null;
                        bool positive = r.Byte() == 1;
                        var mag = r.Bytes(n - 1);
                        var big = new System.Numerics.BigInteger(mag, isUnsigned: true, isBigEndian: false);
                        decimal d = (decimal)big;
                        for (int i = 0; i < Scale; i++) d /= 10m;
                        return positive ? d : -d;
                    }
                case Tds.BigVarChar: case Tds.BigChar: case Tds.NVarChar: case Tds.NChar:
                case Tds.BigVarBinary: case Tds.BigBinary:
                    {
                        int n = r.UShort();
                        return n == 0xFFFF ? null : Decode(r.Bytes(n));
                    }
                case Tds.Text: case Tds.NText: case Tds.Image:
                    {
                        int n = r.Int();
                        return n == -1 ? null : Decode(r.Bytes(n));
                    }
            }
            throw new NotSupportedException("TDS type 0x" + Type.ToString("X2"));
        }

        object ReadPlp(TdsReader r)
        {
            ulong total = r.ULong();
            if (total == ulong.MaxValue) return null;
            var ms = new MemoryStream();
            for (int chunk = r.Int(); chunk != 0; chunk = r.Int()) ms.Write(r.Bytes(chunk));
            return Decode(ms.ToArray());
        }

        object Decode(byte[] bytes)
        {
            if (!IsChar) return bytes;
            return IsUnicode ? Encoding.Unicode.GetString(bytes) : Tds.EncodingOf(Collation).GetString(bytes);
        }

        static object ReadDateTime(TdsReader r, int n)
        {
            var epoch = new System.DateTime(1900, 1, 1);
            if (n == 4) { int days = r.UShort(); int minutes = r.UShort(); return epoch.AddDays(days).AddMinutes(minutes); }
            int d = r.Int(); uint ticks = (uint)r.Int();
            return epoch.AddDays(d).AddMilliseconds(Math.Round(ticks * 10 / 3.0));
        }

        static object ReadMoney(TdsReader r, int n)
        {
            long v = n == 4 ? r.Int() : ((long)r.Int() << 32) | (uint)r.Int();
            return v / 10000m;
        }

        /// <summary>Writes a value (converted to this type) as a ROW or RETURNVALUE carries it.</summary>
        public void WriteValue(TdsWriter w, object v)
        {
            if (v is DBNull) v = null;
            switch (Type)
            {
                case Tds.IntN:
                    if (v == null) { w.Byte(0); return; }
                    long l = Convert.ToInt64(v, CultureInfo.InvariantCulture);
                    w.Byte((byte)MaxLen);
                    switch (MaxLen) { case 1: w.Byte((byte)l); break; case 2: w.UShort((ushort)(short)l); break; case 4: w.Int((int)l); break; default: w.Long(l); break; }
                    return;
                case Tds.BitN:
                    if (v == null) { w.Byte(0); return; }
                    w.Byte(1); w.Byte((byte)(ToBool(v) ? 1 : 0)); return;
                case Tds.FltN:
                    if (v == null) { w.Byte(0); return; }
                    double dbl = Convert.ToDouble(v, CultureInfo.InvariantCulture);
                    if (MaxLen == 4) { w.Byte(4); w.Int(BitConverter.SingleToInt32Bits((float)dbl)); }
                    else { w.Byte(8); w.Long(BitConverter.DoubleToInt64Bits(dbl)); }
                    return;
                case Tds.MoneyN:
                    if (v == null) { w.Byte(0); return; }
                    long m = (long)Math.Round(Convert.ToDecimal(v, CultureInfo.InvariantCulture) * 10000m);
                    if (MaxLen == 4) { w.Byte(4); w.Int((int)m); } else { w.Byte(8); w.Int((int)(m >> 32)); w.Int((int)m); }
                    return;
                case Tds.DateTimeN:
                    {
                        var dt = ToDateTime(v);
                        if (dt == null) { w.Byte(0); return; }
                        var span = dt.Value - new System.DateTime(1900, 1, 1);
                        int days = (int)Math.Floor(span.TotalDays);
                        var rest = dt.Value - new System.DateTime(1900, 1, 1).AddDays(days);
                        if (MaxLen == 4) { w.Byte(4); w.UShort((ushort)days); w.UShort((ushort)rest.TotalMinutes); return; }
                        uint ticks = (uint)Math.Round(rest.TotalMilliseconds * 0.3);
                        w.Byte(8); w.Int(days); w.Int((int)ticks);
                        return;
                    }
                case Tds.Guid:
                    if (v == null) { w.Byte(0); return; }
                    w.Byte(16); w.Bytes((v is System.Guid g ? g : System.Guid.Parse(v.ToString())).ToByteArray()); return;
                case Tds.DecimalN: case Tds.NumericN:
                    {
                        if (v == null) { w.Byte(0); return; }
                        decimal d = Convert.ToDecimal(v, CultureInfo.InvariantCulture);
                        d = Math.Round(d, Scale);
                        var big = new System.Numerics.BigInteger(Math.Abs(d) * Pow10(Scale));
                        var mag = big.ToByteArray(isUnsigned: true, isBigEndian: false);
                        var buf = new byte[16];
                        Array.Copy(mag, buf, Math.Min(mag.Length, 16));
                        w.Byte(17); w.Byte((byte)(d < 0 ? 0 : 1)); w.Bytes(buf);
                        return;
                    }
            }
            byte[] bytes = Encode(v);
            if (IsPlp)
            {
                if (bytes == null) { w.Long(-1); return; }
                w.Long(bytes.Length);
                if (bytes.Length > 0) { w.Int(bytes.Length); w.Bytes(bytes); }
                w.Int(0);
                return;
            }
            if (bytes == null) { w.UShort(0xFFFF); return; }
            if (bytes.Length > MaxLen) Array.Resize(ref bytes, MaxLen);
            w.UShort((ushort)bytes.Length); w.Bytes(bytes);
        }

        byte[] Encode(object v)
        {
            if (v == null) return null;
            if (!IsChar) return v is byte[] b ? b : Encoding.Unicode.GetBytes(Convert.ToString(v, CultureInfo.InvariantCulture));
            string s = v is byte[] raw ? Encoding.UTF8.GetString(raw) : Text(v);
            return IsUnicode ? Encoding.Unicode.GetBytes(s) : Tds.EncodingOf(Collation).GetBytes(s);
        }

        static decimal Pow10(int n) { decimal p = 1; for (int i = 0; i < n; i++) p *= 10; return p; }

        public static string Text(object v)
        {
            switch (v)
            {
                case null: return null;
                case System.DateTime dt: return dt.ToString("yyyy-MM-dd HH:mm:ss.fff", CultureInfo.InvariantCulture);
                case bool b: return b ? "1" : "0";
                case double d: return d.ToString("R", CultureInfo.InvariantCulture);
                default: return Convert.ToString(v, CultureInfo.InvariantCulture);
            }
        }

        public static bool ToBool(object v)
        {
            switch (v)
            {
                case bool b: return b;
                case string s: return s == "1" || s.Equals("true", StringComparison.OrdinalIgnoreCase);
                default: return Convert.ToDouble(v, CultureInfo.InvariantCulture) != 0;
            }
        }

        public static System.DateTime? ToDateTime(object v)
        {
            switch (v)
            {
                case null: return null;
                case System.DateTime dt: return dt;
                case string s:
                    if (System.DateTime.TryParse(s, CultureInfo.InvariantCulture, DateTimeStyles.None, out var p)) return p;
                    return null;
                default: return null;
            }
        }
    }

    /// <summary>Reads little-endian values from one request message.</summary>
    sealed class TdsReader
    {
        readonly byte[] _b;
        public int Pos;
        public TdsReader(byte[] b, int pos = 0) { _b = b; Pos = pos; }
        public bool AtEnd => Pos >= _b.Length;
        public byte Byte() => _b[Pos++];
        public ushort UShort() { var v = (ushort)(_b[Pos] | _b[Pos + 1] << 8); Pos += 2; return v; }
        public int Int() { var v = BitConverter.ToInt32(_b, Pos); Pos += 4; return v; }
        public long Long() { var v = BitConverter.ToInt64(_b, Pos); Pos += 8; return v; }
        public ulong ULong() { var v = BitConverter.ToUInt64(_b, Pos); Pos += 8; return v; }
        public byte[] Bytes(int n) { var v = new byte[n]; Array.Copy(_b, Pos, v, 0, n); Pos += n; return v; }
        public string Unicode(int chars) { var s = Encoding.Unicode.GetString(_b, Pos, chars * 2); Pos += chars * 2; return s; }
        public string BVarChar() => Unicode(Byte());
        public string UsVarChar() => Unicode(UShort());
        public string Rest() => Encoding.Unicode.GetString(_b, Pos, _b.Length - Pos);
        /// <summary>ALL_HEADERS (TDS 7.2+) ahead of a batch or an RPC.</summary>
        public void SkipAllHeaders() { int total = BitConverter.ToInt32(_b, Pos); Pos += total; }
    }

    /// <summary>Builds a reply message; Send splits it into packets.</summary>
    sealed class TdsWriter
    {
        readonly MemoryStream _ms = new MemoryStream();
        int _lastDone = -1;
        public void Byte(byte v) => _ms.WriteByte(v);
        public void UShort(ushort v) { _ms.WriteByte((byte)v); _ms.WriteByte((byte)(v >> 8)); }
        public void Int(int v) => _ms.Write(BitConverter.GetBytes(v));
        public void Long(long v) => _ms.Write(BitConverter.GetBytes(v));
        public void Bytes(byte[] v) => _ms.Write(v);
        public void BVarChar(string s) { s ??= ""; Byte((byte)s.Length); Bytes(Encoding.Unicode.GetBytes(s)); }
        public void UsVarChar(string s) { s ??= ""; UShort((ushort)s.Length); Bytes(Encoding.Unicode.GetBytes(s)); }
        public bool Empty => _ms.Length == 0;

        /// <summary>A DONE-kind token; each is written with DONE_MORE, and Finish clears it on the last.</summary>
        public void Done(byte token, ushort status, ushort curCmd, long count)
        {
            Byte(token);
            _lastDone = (int)_ms.Length;
            UShort((ushort)(status | Tds.DoneMore)); UShort(curCmd); Long(count);
        }

        public void Error(bool info, int number, byte cls, string message, string proc)
        {
            var body = new TdsWriter();
            body.Int(number); body.Byte(1); body.Byte(cls); body.UsVarChar(message); body.BVarChar("STANDIN"); body.BVarChar(proc ?? ""); body.Int(1);
            var bytes = body._ms.ToArray();
            Byte(info ? Tds.TokInfo : Tds.TokError); UShort((ushort)bytes.Length); Bytes(bytes);
        }

        public void EnvChange(byte type, byte[] newValue, byte[] oldValue)
        {
            Byte(Tds.TokEnvChange); UShort((ushort)(1 + newValue.Length + oldValue.Length)); Byte(type); Bytes(newValue); Bytes(oldValue);
        }

        public static byte[] BVar(string s) { var w = new TdsWriter(); w.BVarChar(s); return w._ms.ToArray(); }

        public void ColMetadata(IList<Column> cols)
        {
            Byte(Tds.TokColMetadata); UShort((ushort)cols.Count);
            foreach (var c in cols) { Int(0); UShort(c.Flags); c.Type.Write(this); BVarChar(c.Name); }
        }

        /// <summary>
        /// Browse mode (SET NO_BROWSETABLE ON, as SqlCommandBuilder asks): TABNAME, the base tables
        /// (one-part names), and COLINFO, each column's table (1-based; 0 for an expression), key flag
        /// and base column name.
        /// </summary>
        public void BrowseInfo(IList<string> tables, IList<Column> cols)
        {
            var t = new TdsWriter();
            foreach (var name in tables) { t.Byte(1); t.UsVarChar(name); }
            var tb = t._ms.ToArray();
            Byte(0xA4); UShort((ushort)tb.Length); Bytes(tb);
            var ci = new TdsWriter();
            for (int i = 0; i < cols.Count; i++)
            {
                var c = cols[i];
                bool renamed = c.BaseColumn != null && c.BaseColumn != c.Name;
                ci.Byte((byte)(i + 1)); ci.Byte(c.Table);
                ci.Byte((byte)((c.Table == 0 ? 0x04 : 0) | (c.Key ? 0x08 : 0) | (renamed ? 0x20 : 0)));
                if (renamed) ci.BVarChar(c.BaseColumn);
            }
            var cb = ci._ms.ToArray();
            Byte(0xA5); UShort((ushort)cb.Length); Bytes(cb);
        }

        public void Row(IList<Column> cols, object[] values)
        {
            Byte(Tds.TokRow);
            for (int i = 0; i < cols.Count; i++) cols[i].Type.WriteValue(this, values[i]);
        }

        public byte[] Finish()
        {
            var bytes = _ms.ToArray();
            if (_lastDone >= 0) bytes[_lastDone] &= unchecked((byte)~Tds.DoneMore);
            return bytes;
        }
    }

    sealed class Column
    {
        public string Name;
        public TypeInfo Type;
        /// <summary>COLMETADATA flags: 0x01 nullable, 0x08 updatable (unknown), 0x10 identity.</summary>
        public ushort Flags = 0x0001;
        /// <summary>Browse mode: the base table's number in TABNAME (0: an expression), key column, base column name.</summary>
        public byte Table;
        public bool Key;
        public string BaseColumn;
    }

    /// <summary>Packets over one client socket.</summary>
    sealed class TdsStream
    {
        readonly Stream _s;
        public int PacketSize = 4096;
        byte _packetId;
        public TdsStream(Stream s) { _s = s; }

        /// <summary>Reads one whole message; null when the client has gone.</summary>
        public (byte type, byte[] data)? Read()
        {
            var ms = new MemoryStream();
            byte type = 0;
            var header = new byte[8];
            while (true)
            {
                if (!Fill(header)) return null;
                type = header[0];
                int len = header[2] << 8 | header[3];
                var body = new byte[len - 8];
                if (!Fill(body)) return null;
                ms.Write(body);
                if ((header[1] & 0x01) != 0) break;
            }
            return (type, ms.ToArray());
        }

        bool Fill(byte[] buf)
        {
            int got = 0;
            while (got < buf.Length)
            {
                int n = _s.Read(buf, got, buf.Length - got);
                if (n <= 0) return false;
                got += n;
            }
            return true;
        }

        public void Send(byte type, byte[] data)
        {
            int max = PacketSize - 8, pos = 0;
            do
            {
                int n = Math.Min(max, data.Length - pos);
                bool last = pos + n >= data.Length;
                var pkt = new byte[n + 8];
                pkt[0] = type; pkt[1] = (byte)(last ? 1 : 0);
                pkt[2] = (byte)((n + 8) >> 8); pkt[3] = (byte)(n + 8);
                pkt[4] = 0; pkt[5] = 0x33; pkt[6] = ++_packetId; pkt[7] = 0;
                Array.Copy(data, pos, pkt, 8, n);
                _s.Write(pkt);
                pos += n;
            } while (pos < data.Length);
            _s.Flush();
        }
    }
}
