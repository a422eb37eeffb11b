// Stand-in for SQL Server, used only on this machine for running and testing the project.
// This file: TDS encoding (tokens, column metadata, row values, packets) and decoding of RPC parameter values.
using System.Globalization;
using System.Numerics;
using System.Text;

/// <summary>
/// Encodes result tokens and packets and decodes RPC parameters into the few types SQLite binds:
/// integers and bits as long, floats, money and decimals as double, dates as text, so unlike SQL
/// Server, decimal and money parameters can lose precision.
/// </summary>
enum ColType { Int, Bit, Str, StrMax, Date, Dec, Money, Float, Bin, BinMax, Guid }

// A result column as sent in COLMETADATA; Table/Origin/Key/Identity feed the browse-mode tokens.
class Column
{
    public string Name, Table, Origin;
    public ColType Type;
    public int Size = 4, Precision = 18, Scale;
    public bool Key, Identity, Nullable = true;
}

class TdsWriter
{
    public static readonly byte[] Collation = { 0x09, 0x04, 0xD0, 0x00, 0x34 }; // Latin1_General_CI_AS
    static readonly DateTime Epoch = new(1900, 1, 1);
    static readonly CultureInfo Inv = CultureInfo.InvariantCulture;

    readonly MemoryStream ms = new();
    int lastDone = -1;

    public void U8(int v) => ms.WriteByte((byte)v);
    public void U16(int v) { U8(v); U8(v >> 8); }
    public void I32(int v) { U16(v); U16(v >> 16); }
    public void I64(long v) { I32((int)v); I32((int)(v >> 32)); }
    public void Bytes(byte[] b) => ms.Write(b);
    public void Text(string s) => Bytes(Encoding.Unicode.GetBytes(s));
    public void BVarChar(string s) { s ??= ""; if (s.Length > 255) s = s[..255]; U8(s.Length); Text(s); }
    public void UsVarChar(string s) { U16(s.Length); Text(s); }

    // A token whose body is preceded by its 2-byte length.
    public void Token(int type, Action body)
    {
        U8(type);
        long at = ms.Position;
        U16(0);
        body();
        long end = ms.Position;
        ms.Position = at;
        U16((int)(end - at - 2));
        ms.Position = end;
    }

    public void EnvChange(int type, string newValue, string oldValue) =>
        Token(0xE3, () => { U8(type); BVarChar(newValue); BVarChar(oldValue); });

    public void Done(int token, int status, int curCmd, long count)
    {
        U8(token);
        lastDone = (int)ms.Position;
        U16(status); U16(curCmd); I64(count);
    }

    public void Append(TdsWriter other)
    {
        if (other.lastDone >= 0) lastDone = (int)ms.Position + other.lastDone;
        other.ms.WriteTo(ms);
    }

    // Ends a batch response: the last DONE loses its DONE_MORE bit.
    public void Finish()
    {
        if (lastDone < 0) Done(0xFD, 0, 0, 0);
        else ms.GetBuffer()[lastDone] &= 0xFE;
    }

    public void Error(int number, string message) => Token(0xAA, () =>
    {
        I32(number); U8(1); U8(16);
        UsVarChar(message); BVarChar("TdsServer"); BVarChar(""); I32(1);
    });

    public void ColMetadata(IList<Column> cols)
    {
        U8(0x81);
        U16(cols.Count);
        foreach (var c in cols)
        {
            I32(0); // user type
            U16((c.Nullable ? 0x0001 : 0) | 0x0008 | (c.Identity ? 0x0010 : 0)); // nullable, updatable, identity
            switch (c.Type)
            {
                case ColType.Int when !c.Nullable: U8(c.Size switch { 1 => 0x30, 2 => 0x34, 8 => 0x7F, _ => 0x38 }); break; // fixed INTx
                case ColType.Int: U8(0x26); U8(c.Size); break;
                case ColType.Bit: U8(0x68); U8(1); break;
                case ColType.Float: U8(0x6D); U8(8); break;
                case ColType.Date: U8(0x6F); U8(8); break;
                case ColType.Money: U8(0x6E); U8(8); break;
                case ColType.Dec: U8(0x6A); U8(17); U8(c.Precision); U8(c.Scale); break;
                case ColType.Guid: U8(0x24); U8(16); break;
                // Every string column is described as NVARCHAR with an 8000-byte maximum whatever
                // its declared length, where SQL Server sends the column's own length.
                case ColType.Str: U8(0xE7); U16(8000); Bytes(Collation); break;
                case ColType.StrMax: U8(0xE7); U16(0xFFFF); Bytes(Collation); break;
                case ColType.Bin: U8(0xA5); U16(8000); break;
                case ColType.BinMax: U8(0xA5); U16(0xFFFF); break;
            }
            BVarChar(c.Name);
        }
    }

    // TABNAME and COLINFO tokens: base tables and key columns, for CommandBehavior.KeyInfo.
    public void BrowseInfo(IList<Column> cols)
    {
        var tables = cols.Where(c => c.Table != null).Select(c => c.Table).Distinct().ToList();
        Token(0xA4, () => { foreach (var t in tables) { U8(1); UsVarChar(t); } });
        Token(0xA5, () =>
        {
            for (int i = 0; i < cols.Count; i++)
            {
                var c = cols[i];
                bool different = c.Origin != null && c.Origin != c.Name;
                U8(i + 1);
                U8(c.Table == null ? 0 : tables.IndexOf(c.Table) + 1);
                U8((c.Table == null ? 0x04 : 0) | (c.Key ? 0x08 : 0) | (different ? 0x20 : 0));
                if (different) BVarChar(c.Origin);
            }
        });
    }

    public void Row(IList<Column> cols, object[] values)
    {
        U8(0xD1);
        for (int i = 0; i < cols.Count; i++) Value(cols[i], values[i] is DBNull ? null : values[i]);
    }

    void Value(Column c, object v)
    {
        switch (c.Type)
        {
            case ColType.Int:
                if (v == null) { U8(0); break; }
                long n = Convert.ToInt64(v, Inv);
                if (c.Nullable) U8(c.Size);
                if (c.Size == 1) U8((int)n); else if (c.Size == 2) U16((int)n); else if (c.Size == 4) I32((int)n); else I64(n);
                break;
            case ColType.Bit:
                if (v == null) U8(0); else { U8(1); U8(ToBool(v) ? 1 : 0); }
                break;
            case ColType.Float:
                if (v == null) U8(0); else { U8(8); I64(BitConverter.DoubleToInt64Bits(Convert.ToDouble(v, Inv))); }
                break;
            case ColType.Money:
                if (v == null) { U8(0); break; }
                long m = (long)Math.Round(Convert.ToDecimal(v, Inv) * 10000m);
                U8(8); I32((int)(m >> 32)); I32((int)m);
                break;
            case ColType.Dec:
                if (v == null) { U8(0); break; }
                decimal d = Math.Round(Convert.ToDecimal(v, Inv), Math.Min(c.Scale, 28));
                var bits = decimal.GetBits(d);
                var mag = (new BigInteger((uint)bits[2]) << 64) + (new BigInteger((uint)bits[1]) << 32) + (uint)bits[0];
                mag *= BigInteger.Pow(10, c.Scale - ((bits[3] >> 16) & 0xFF));
                var bytes = new byte[16];
                mag.ToByteArray(isUnsigned: true).CopyTo(bytes, 0);
                U8(17); U8(d < 0 ? 0 : 1); Bytes(bytes);
                break;
            case ColType.Date:
                var t = ToDate(v);
                if (t == null) { U8(0); break; }
                int days = (t.Value.Date - Epoch).Days;
                long ticks = (long)Math.Round(t.Value.TimeOfDay.TotalMilliseconds * 0.3);
                if (ticks >= 25920000) { days++; ticks = 0; }
                U8(8); I32(days); I32((int)ticks);
                break;
            case ColType.Guid:
                if (v == null) U8(0); else { U8(16); Bytes(v is byte[] g ? g : Guid.Parse(v.ToString()).ToByteArray()); }
                break;
            case ColType.Str:
                if (v == null) U16(0xFFFF); else { var s = Encoding.Unicode.GetBytes(ToText(v)); U16(s.Length); Bytes(s); }
                break;
            case ColType.Bin:
                if (v == null) U16(0xFFFF); else { var b = ToBytes(v); U16(b.Length); Bytes(b); }
                break;
            case ColType.StrMax:
            case ColType.BinMax:
                if (v == null) { I64(-1); break; }
                var data = c.Type == ColType.StrMax ? Encoding.Unicode.GetBytes(ToText(v)) : ToBytes(v);
                I64(data.Length);
                if (data.Length > 0) { I32(data.Length); Bytes(data); }
                I32(0);
                break;
        }
    }

    public static bool ToBool(object v) => v is string s
        ? s == "1" || s.Equals("true", StringComparison.OrdinalIgnoreCase)
        : Convert.ToDouble(v, Inv) != 0;

    public static DateTime? ToDate(object v) =>
        v is string s && DateTime.TryParse(s, Inv, DateTimeStyles.None, out var t) ? t : null;

    public static string ToText(object v) => v switch
    {
        byte[] b => Convert.ToHexString(b),
        IFormattable f => f.ToString(null, Inv),
        _ => v.ToString()
    };

    static byte[] ToBytes(object v) => v as byte[] ?? Encoding.UTF8.GetBytes(ToText(v));

    // Writes the message as packets of at most packetSize bytes, the last one with the EOM bit.
    public void Send(Stream stream, int packetSize, byte type = 0x04)
    {
        var data = ms.ToArray();
        int offset = 0, id = 1;
        do
        {
            int n = Math.Min(packetSize - 8, data.Length - offset);
            bool last = offset + n >= data.Length;
            int length = n + 8;
            // Bytes four and five are the SPID, fixed at 51 for every connection, whereas SQL
            // Server gives each session its own.
            stream.Write(new byte[] { type, (byte)(last ? 1 : 0), (byte)(length >> 8), (byte)length, 0, 51, (byte)id++, 0 });
            stream.Write(data, offset, n);
            offset += n;
        } while (offset < data.Length);
        stream.Flush();
    }
}

// Reads a request body; Value() decodes one RPC parameter (TYPE_INFO and value) into what SQLite binds.
class TdsReader
{
    static readonly DateTime Epoch = new(1900, 1, 1);
    readonly byte[] b;
    public int Pos;

    public TdsReader(byte[] data) => b = data;
    public bool More => Pos < b.Length;
    public byte Peek() => b[Pos];
    public byte U8() => b[Pos++];
    public int U16() { int v = b[Pos] | b[Pos + 1] << 8; Pos += 2; return v; }
    public int I32() { int v = BitConverter.ToInt32(b, Pos); Pos += 4; return v; }
    public long I64() { long v = BitConverter.ToInt64(b, Pos); Pos += 8; return v; }
    public byte[] Bytes(int n) { var r = b.AsSpan(Pos, n).ToArray(); Pos += n; return r; }
    public string Str(int chars) => Encoding.Unicode.GetString(Bytes(chars * 2));

    // ALL_HEADERS (TDS 7.2+) starts with its total length.
    public void SkipAllHeaders()
    {
        if (b.Length >= 4 && BitConverter.ToInt32(b, 0) is int n && n >= 4 && n <= b.Length && n < 1000) Pos = n;
    }

    public object Value()
    {
        int type = U8();
        switch (type)
        {
            case 0x1F: return null;                                   // NULL
            case 0x30: return (long)U8();                             // TINYINT
            case 0x34: return (long)(short)U16();                     // SMALLINT
            case 0x38: return (long)I32();                            // INT
            case 0x7F: return I64();                                  // BIGINT
            case 0x32: return U8() != 0 ? 1L : 0L;                    // BIT
            case 0x3B: return (double)BitConverter.Int32BitsToSingle(I32());
            case 0x3E: return BitConverter.Int64BitsToDouble(I64());
            case 0x3C: return Money(8);
            case 0x7A: return Money(4);
            case 0x3D: return Date(8);
            case 0x3A: return Date(4);
            case 0x26: U8(); return U8() switch { 0 => null, 1 => (long)U8(), 2 => (long)(short)U16(), 4 => (long)I32(), _ => I64() };
            case 0x68: U8(); return U8() == 0 ? null : U8() != 0 ? 1L : 0L;
            case 0x6D: U8(); return U8() switch { 0 => null, 4 => (double)BitConverter.Int32BitsToSingle(I32()), _ => BitConverter.Int64BitsToDouble(I64()) };
            case 0x6E: { U8(); int n = U8(); return n == 0 ? null : Money(n); }
            case 0x6F: { U8(); int n = U8(); return n == 0 ? null : Date(n); }
            case 0x6A: case 0x6C: return Decimal();
            case 0x24: { U8(); int n = U8(); return n == 0 ? null : new Guid(Bytes(16)).ToString().ToUpperInvariant(); }
            case 0x28: { int n = U8(); return n == 0 ? null : Format(DateTime.MinValue.AddDays(U24())); }
            case 0x2A: return DateTime2();
            case 0xE7: case 0xEF: case 0xA7: case 0xAF: case 0xA5: case 0xAD: return VarLen(type);
            case 0x63: case 0x23: case 0x22:                          // NTEXT, TEXT, IMAGE
            {
                I32();
                var collation = type == 0x22 ? null : Bytes(5);
                Encoding enc = type == 0x22 ? null : type == 0x63 ? Encoding.Unicode : CodePage(collation);
                int n = I32();
                return n == -1 ? null : Decode(Bytes(n), enc);
            }
            case 0xF1: { if (U8() != 0) { Str(U8()); Str(U8()); Str(U16()); } return Decode(Plp(), Encoding.Unicode); } // XML
            // Types not listed here, such as TIME, DATETIMEOFFSET, SQL_VARIANT and table-valued
            // parameters, are refused although SQL Server accepts them.
            default: throw new NotSupportedException($"parameter type 0x{type:X2} is not supported");
        }
    }

    object VarLen(int type)
    {
        int max = U16();
        Encoding enc = type is 0xE7 or 0xEF ? Encoding.Unicode : null;
        if (type is 0xE7 or 0xEF or 0xA7 or 0xAF) { var collation = Bytes(5); enc ??= CodePage(collation); }
        if (max == 0xFFFF) return Decode(Plp(), enc);
        int n = U16();
        return n == 0xFFFF ? null : Decode(Bytes(n), enc);
    }

    byte[] Plp()
    {
        if (I64() == -1) return null;
        var buffer = new MemoryStream();
        for (int n = I32(); n != 0; n = I32()) buffer.Write(Bytes(n));
        return buffer.ToArray();
    }

    static object Decode(byte[] data, Encoding enc) => data == null ? null : enc == null ? data : enc.GetString(data);

    /// <summary>
    /// The collation bytes are ignored, so a non-Unicode text parameter is decoded as code page
    /// 1252 whatever collation the client sent, unlike SQL Server.
    /// </summary>
    static Encoding CodePage(byte[] collation) => Encoding.GetEncoding(1252); // the Latin1_General collation's code page

    object Money(int n)
    {
        long v = n == 4 ? I32() : ((long)I32() << 32) | (uint)I32();
        return (double)(v / 10000m);
    }

    object Date(int n)
    {
        if (n == 4) { int days = U16(), minutes = U16(); return Format(Epoch.AddDays(days).AddMinutes(minutes)); }
        int d = I32();
        long ticks = (uint)I32();
        // whole milliseconds the way SqlClient reads them back, so stored values round-trip
        return Format(Epoch.AddDays(d).AddMilliseconds((long)(ticks / 0.3 + 0.5)));
    }

    object DateTime2()
    {
        int scale = U8(), n = U8();
        if (n == 0) return null;
        var t = Bytes(n - 3);
        long units = 0;
        for (int i = t.Length - 1; i >= 0; i--) units = units << 8 | t[i];
        for (int i = scale; i < 7; i++) units *= 10;
        return Format(DateTime.MinValue.AddDays(U24()).AddTicks(units));
    }

    object Decimal()
    {
        U8();
        U8(); // precision
        int scale = U8(), n = U8();
        if (n == 0) return null;
        bool positive = U8() == 1;
        var mag = new BigInteger(Bytes(n - 1), isUnsigned: true);
        return (double)((decimal)mag / (decimal)Math.Pow(10, scale)) * (positive ? 1 : -1);
    }

    int U24() { int v = b[Pos] | b[Pos + 1] << 8 | b[Pos + 2] << 16; Pos += 3; return v; }

    public static string Format(DateTime t) => t.ToString("yyyy-MM-dd HH:mm:ss.fff", CultureInfo.InvariantCulture);
}
