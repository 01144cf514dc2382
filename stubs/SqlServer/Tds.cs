// Stand-in for SQL Server, for tests and local runs: the TDS 7.4 wire format it speaks (packets, types,
// values and the response tokens that SqlClient reads).
using System.Globalization;
using System.Numerics;
using System.Text;

namespace SqlServerStandIn;

/// <summary>A TDS type: Id is the TYPE_INFO byte; Size the fixed length (INTN...) or the byte length of a
/// variable type (0xFFFF = max, sent as PLP).</summary>
sealed class TdsType
{
    public const byte Int = 0x26, Bit = 0x68, Float = 0x6D, Money = 0x6E, DateTime = 0x6F, Decimal = 0x6A, Numeric = 0x6C,
        Guid = 0x24, NVarChar = 0xE7, VarChar = 0xA7, NChar = 0xEF, Char = 0xAF, VarBinary = 0xA5, Binary = 0xAD,
        Date = 0x28, Time = 0x29, DateTime2 = 0x2A;
    public byte Id; public int Size; public byte Prec, Scale;
    /// <summary>
    /// Every string column and value is described with this one collation, whatever the table
    /// declares, where SQL Server sends each column's own collation.
    /// </summary>
    public static readonly byte[] Collation = { 0x09, 0x04, 0xD0, 0x00, 0x34 }; // Latin1_General, case-insensitive (sort 52)

    public bool Fixed; // sent as the fixed-length type (no length byte): what clients expect for NOT NULL columns

    /// <summary>This type for a NOT NULL column: INTN, BITN, FLTN, MONEYN and DATETIMN become INT4, BIT, FLT8...</summary>
    public TdsType NotNull() => Id is Int or Bit or Float or Money or DateTime ? new TdsType { Id = Id, Size = Size, Fixed = true } : this;

    byte FixedId => Id switch
    {
        Int => Size switch { 1 => (byte)0x30, 2 => (byte)0x34, 8 => (byte)0x7F, _ => (byte)0x38 },
        Bit => 0x32, Float => Size == 4 ? (byte)0x3B : (byte)0x3E, Money => 0x3C, _ => 0x3D
    };

    public bool IsMax => Size == 0xFFFF && (Id == NVarChar || Id == VarBinary || Id == VarChar);
    bool IsString => Id is NVarChar or VarChar or NChar or Char;
    bool IsUShortLen => IsString || Id is VarBinary or Binary;

    public static TdsType Of(byte id, int size, byte prec = 0, byte scale = 0) => new() { Id = id, Size = size, Prec = prec, Scale = scale };
    public static TdsType NVarCharOf(int chars) => Of(NVarChar, chars < 0 || chars > 4000 ? 0xFFFF : Math.Max(chars, 1) * 2);

    /// <summary>The type for a SQL Server type name as declared in a table (int, nvarchar(50), decimal(18,2), money, image...).</summary>
    public static TdsType FromDecl(string decl)
    {
        if (string.IsNullOrWhiteSpace(decl)) return null;
        var m = System.Text.RegularExpressions.Regex.Match(decl.Trim(), @"^([A-Za-z_ ]+?)\s*(?:\(\s*(\w+)\s*(?:,\s*(\d+)\s*)?\))?$");
        if (!m.Success) return null;
        string name = m.Groups[1].Value.ToLowerInvariant(), a = m.Groups[2].Value;
        int len = a.Equals("max", StringComparison.OrdinalIgnoreCase) ? -1 : int.TryParse(a, out var x) ? x : 0;
        int scale = int.TryParse(m.Groups[3].Value, out var y) ? y : 0;
        // Several SQL Server types map onto fewer TDS types, so clients see other column types
        // than SQL Server would report. Date, smalldatetime and datetime2 become datetime. Char,
        // varchar, nchar, time, text, ntext, xml and uniqueidentifier become nvarchar, or
        // nvarchar(max) above 4000 characters. Binary, image, timestamp and rowversion become
        // varbinary. Smallmoney becomes money. Float(n) stays 8 bytes even where SQL Server would
        // make it real.
        return name switch
        {
            "int" or "integer" => Of(Int, 4),
            "bigint" => Of(Int, 8),
            "smallint" => Of(Int, 2),
            "tinyint" => Of(Int, 1),
            "bit" => Of(Bit, 1),
            "float" or "double" => Of(Float, 8),
            "real" => Of(Float, 4),
            "money" or "smallmoney" => Of(Money, 8),
            "decimal" or "numeric" => Of(Decimal, 17, (byte)(len > 0 ? len : 18), (byte)scale),
            "datetime" or "smalldatetime" or "datetime2" or "date" => Of(DateTime, 8),
            "char" or "varchar" or "nchar" or "nvarchar" or "sysname" or "time" => NVarCharOf(a.Length == 0 ? (name == "sysname" ? 128 : name == "time" ? 16 : 1) : len),
            "text" or "ntext" or "xml" => NVarCharOf(-1),
            "uniqueidentifier" => NVarCharOf(36),
            "binary" or "varbinary" => Of(VarBinary, len < 0 || len > 8000 ? 0xFFFF : Math.Max(len, 1)),
            "image" or "timestamp" or "rowversion" => Of(VarBinary, 0xFFFF),
            _ => null
        };
    }

    public string SqlName => Id switch
    {
        Int => Size switch { 8 => "bigint", 2 => "smallint", 1 => "tinyint", _ => "int" },
        Bit => "bit", Float => Size == 4 ? "real" : "float", Money => "money", DateTime => "datetime",
        Decimal or Numeric => "decimal", VarBinary => "varbinary", _ => "nvarchar"
    };

    public void WriteInfo(TdsWriter w)
    {
        if (Fixed) { w.Byte(FixedId); return; }
        w.Byte(Id);
        switch (Id)
        {
            case Int: case Bit: case Float: case Money: case DateTime: case Guid: w.Byte((byte)Size); break;
            case Decimal: case Numeric: w.Byte(17); w.Byte(Prec); w.Byte(Scale); break;
            case Date: break;
            case Time: case DateTime2: w.Byte(Scale); break;
            default:
                w.UShort((ushort)Size);
                if (IsString) w.Bytes(Collation);
                break;
        }
    }

    public static TdsType ReadInfo(TdsReader r)
    {
        var t = new TdsType { Id = r.Byte() };
        switch (t.Id)
        {
            case Int: case Bit: case Float: case Money: case DateTime: case Guid: t.Size = r.Byte(); break;
            case Decimal: case Numeric: t.Size = r.Byte(); t.Prec = r.Byte(); t.Scale = r.Byte(); break;
            case Date: break;
            case Time: case DateTime2: t.Scale = r.Byte(); break;
            // The parameter's collation is skipped. Varchar and char data are then read as
            // ISO-8859-1 whatever collation the parameter names, where SQL Server uses that
            // collation's code page.
            case NVarChar: case VarChar: case NChar: case Char: t.Size = r.UShort(); r.Skip(5); break;
            case VarBinary: case Binary: t.Size = r.UShort(); break;
            // Parameters of any other TDS type, such as datetimeoffset, xml, sql_variant or
            // table-valued, are refused here, while SQL Server accepts them.
            default: throw new SqlError(8016, $"The stand-in does not take parameters of TDS type 0x{t.Id:X2}.");
        }
        return t;
    }

    /// <summary>Writes a value (CLR value from SQLite or from the client, or DBNull) in this type.</summary>
    public void WriteValue(TdsWriter w, object v)
    {
        bool nul = v == null || v is DBNull;
        if (IsMax)
        {
            if (nul) { w.ULong(ulong.MaxValue); return; }
            byte[] b = Id == VarBinary ? Values.ToBytes(v) : Encoding.Unicode.GetBytes(Values.ToText(v));
            w.ULong((ulong)b.Length);
            if (b.Length > 0) { w.UInt((uint)b.Length); w.Bytes(b); }
            w.UInt(0);
            return;
        }
        if (IsUShortLen)
        {
            if (nul) { w.UShort(0xFFFF); return; }
            byte[] b = IsString ? (Id is VarChar or Char ? Encoding.Latin1.GetBytes(Values.ToText(v)) : Encoding.Unicode.GetBytes(Values.ToText(v))) : Values.ToBytes(v);
            if (b.Length > Size) b = b[..(Size & ~(IsString && Id is NVarChar or NChar ? 1 : 0))];
            w.UShort((ushort)b.Length); w.Bytes(b);
            return;
        }
        if (Fixed)
        {
            var inner = new TdsWriter();
            new TdsType { Id = Id, Size = Size }.WriteValue(inner, nul ? 0L : v);
            w.Bytes(inner.S.ToArray()[1..]);
            return;
        }
        if (nul) { w.Byte(0); return; }
        switch (Id)
        {
            case Int:
                long l = Values.ToLong(v);
                w.Byte((byte)Size);
                if (Size == 1) w.Byte((byte)l); else if (Size == 2) w.UShort((ushort)(short)l); else if (Size == 4) w.UInt((uint)(int)l); else w.ULong((ulong)l);
                break;
            case Bit: w.Byte(1); w.Byte(Values.ToLong(v) != 0 ? (byte)1 : (byte)0); break;
            case Float:
                double d = Values.ToDouble(v);
                if (Size == 4) { w.Byte(4); w.Bytes(BitConverter.GetBytes((float)d)); } else { w.Byte(8); w.Bytes(BitConverter.GetBytes(d)); }
                break;
            case Money:
                long m = (long)Math.Round(Values.ToDecimal(v) * 10000m);
                w.Byte(8); w.UInt((uint)(m >> 32)); w.UInt((uint)m);
                break;
            case DateTime:
                var dt = Values.ToDate(v);
                int days = (dt.Date - new System.DateTime(1900, 1, 1)).Days;
                long ticks = (long)Math.Round(dt.TimeOfDay.Ticks * 300.0 / TimeSpan.TicksPerSecond);
                if (ticks >= 300L * 86400) { days++; ticks = 0; }
                w.Byte(8); w.UInt((uint)days); w.UInt((uint)ticks);
                break;
            case Decimal: case Numeric:
                var dec = Math.Round(Values.ToDecimal(v), Scale, MidpointRounding.AwayFromZero);
                var big = new BigInteger(Math.Abs(dec) * (decimal)Math.Pow(10, Scale));
                var mag = new byte[16];
                var raw = big.ToByteArray(isUnsigned: true, isBigEndian: false);
                Array.Copy(raw, mag, Math.Min(raw.Length, 16));
                w.Byte(17); w.Byte(dec < 0 ? (byte)0 : (byte)1); w.Bytes(mag);
                break;
            case Guid: w.Byte(16); w.Bytes((v is System.Guid g ? g : System.Guid.Parse(Values.ToText(v))).ToByteArray()); break;
            default: throw new SqlError(8016, $"The stand-in cannot send TDS type 0x{Id:X2}.");
        }
    }

    public object ReadValue(TdsReader r)
    {
        if (IsMax)
        {
            ulong total = r.ULong();
            if (total == ulong.MaxValue) return DBNull.Value;
            var ms = new MemoryStream();
            for (uint c; (c = r.UInt()) != 0;) ms.Write(r.Bytes((int)c));
            return Id == VarBinary ? ms.ToArray() : Id == VarChar ? Encoding.Latin1.GetString(ms.ToArray()) : Encoding.Unicode.GetString(ms.ToArray());
        }
        if (IsUShortLen)
        {
            int n = r.UShort();
            if (n == 0xFFFF) return DBNull.Value;
            var b = r.Bytes(n);
            return Id is NVarChar or NChar ? Encoding.Unicode.GetString(b) : Id is VarChar or Char ? Encoding.Latin1.GetString(b) : b;
        }
        int len = r.Byte();
        if (len == 0) return DBNull.Value;
        var d = r.Bytes(len);
        switch (Id)
        {
            case Int: return len switch { 1 => (long)d[0], 2 => (long)BitConverter.ToInt16(d), 4 => (long)BitConverter.ToInt32(d), _ => BitConverter.ToInt64(d) };
            case Bit: return d[0] != 0;
            case Float: return len == 4 ? (double)BitConverter.ToSingle(d) : BitConverter.ToDouble(d);
            case Money: return len == 4 ? BitConverter.ToInt32(d) / 10000m : (((long)BitConverter.ToInt32(d, 0) << 32) | BitConverter.ToUInt32(d, 4)) / 10000m;
            case DateTime:
                if (len == 4) return new System.DateTime(1900, 1, 1).AddDays(BitConverter.ToUInt16(d, 0)).AddMinutes(BitConverter.ToUInt16(d, 2));
                return new System.DateTime(1900, 1, 1).AddDays(BitConverter.ToInt32(d, 0)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(d, 4) * 10 / 3.0));
            case Decimal: case Numeric:
                var mag = new BigInteger(d.AsSpan(1), isUnsigned: true);
                var val = (decimal)mag / (decimal)Math.Pow(10, Scale);
                return d[0] == 1 ? val : -val;
            case Guid: return new System.Guid(d);
            case Date: return new System.DateTime(1, 1, 1).AddDays(d[0] | d[1] << 8 | d[2] << 16);
            case Time: case DateTime2:
                int tl = Scale <= 2 ? 3 : Scale <= 4 ? 4 : 5;
                long units = 0;
                for (int i = tl - 1; i >= 0; i--) units = units << 8 | d[i];
                var tod = TimeSpan.FromTicks(units * (long)Math.Pow(10, 7 - Scale));
                // A time parameter comes back as text in whole seconds, so any fraction of a
                // second the client sent is lost. SQL Server keeps it to the parameter's scale.
                if (Id == Time) return tod.ToString(@"hh\:mm\:ss");
                return new System.DateTime(1, 1, 1).AddDays(d[tl] | d[tl + 1] << 8 | d[tl + 2] << 16) + tod;
        }
        return DBNull.Value;
    }
}

/// <summary>Conversions between what SQLite stores and what the TDS types carry.</summary>
static class Values
{
    static readonly CultureInfo Inv = CultureInfo.InvariantCulture;

    public static string DateText(DateTime d) => d.ToString(d.Millisecond == 0 ? "yyyy-MM-dd HH:mm:ss" : "yyyy-MM-dd HH:mm:ss.fff", Inv);

    /// <summary>A client value as SQLite stores it.</summary>
    public static object ToSqlite(object v) => v switch
    {
        null => DBNull.Value,
        DateTime d => DateText(d),
        bool b => b ? 1L : 0L,
        decimal m => m == Math.Truncate(m) && Math.Abs(m) < long.MaxValue ? (object)(long)m : (double)m,
        Guid g => g.ToString().ToUpperInvariant(),
        _ => v
    };

    public static string ToText(object v) => v switch
    {
        string s => s,
        byte[] b => Encoding.UTF8.GetString(b),
        double d => d.ToString("R", Inv),
        DateTime t => DateText(t),
        IFormattable f => f.ToString(null, Inv),
        _ => v.ToString()
    };

    public static byte[] ToBytes(object v) => v is byte[] b ? b : Encoding.UTF8.GetBytes(ToText(v));

    public static long ToLong(object v) => v switch
    {
        long l => l, int i => i, bool b => b ? 1 : 0, double d => (long)Math.Round(d), decimal m => (long)Math.Round(m),
        string s when long.TryParse(s.Trim(), NumberStyles.Integer, Inv, out var l) => l,
        string s when double.TryParse(s.Trim(), NumberStyles.Float, Inv, out var d) => (long)Math.Round(d),
        string s when bool.TryParse(s.Trim(), out var b) => b ? 1 : 0,
        _ => throw new SqlError(245, $"Conversion failed when converting the value '{ToText(v)}' to data type int.")
    };

    public static double ToDouble(object v) => v switch
    {
        double d => d, long l => l, int i => i, decimal m => (double)m,
        string s when double.TryParse(s.Trim(), NumberStyles.Float, Inv, out var d) => d,
        _ => throw new SqlError(8114, $"Error converting data type nvarchar to float ('{ToText(v)}').")
    };

    public static decimal ToDecimal(object v) => v switch
    {
        decimal m => m, long l => l, int i => i, double d => (decimal)d,
        string s when decimal.TryParse(s.Trim(), NumberStyles.Float, Inv, out var m) => m,
        _ => throw new SqlError(8114, $"Error converting data type nvarchar to numeric ('{ToText(v)}').")
    };

    public static DateTime ToDate(object v) => v switch
    {
        DateTime d => d,
        string s when TimeSpan.TryParseExact(s.Trim(), new[] { @"h\:mm\:ss", @"h\:mm", @"h\:mm\:ss\.FFF" }, Inv, out var t) => new DateTime(1900, 1, 1) + t, // time only: day 0, as the server keeps it
        string s when DateTime.TryParse(s.Trim(), Inv, DateTimeStyles.None, out var d) => d,
        _ => throw new SqlError(241, $"Conversion failed when converting date and/or time from character string ('{ToText(v)}').")
    };

    public static bool LooksLikeDate(string s) => System.Text.RegularExpressions.Regex.IsMatch(s, @"^\d{4}-\d{2}-\d{2} \d{2}:\d{2}:\d{2}(\.\d+)?$");
}

sealed class TdsWriter
{
    public readonly MemoryStream S = new();
    public void Byte(byte b) => S.WriteByte(b);
    public void Bytes(byte[] b) => S.Write(b);
    public void UShort(ushort v) { Byte((byte)v); Byte((byte)(v >> 8)); }
    public void UInt(uint v) { UShort((ushort)v); UShort((ushort)(v >> 16)); }
    public void ULong(ulong v) { UInt((uint)v); UInt((uint)(v >> 32)); }
    public void BVarChar(string s) { s ??= ""; Byte((byte)s.Length); Bytes(Encoding.Unicode.GetBytes(s)); }
    public void USVarChar(string s) { s ??= ""; UShort((ushort)s.Length); Bytes(Encoding.Unicode.GetBytes(s)); }
    public void BVarByte(byte[] b) { Byte((byte)b.Length); Bytes(b); }

    /// <summary>Writes a token whose body is preceded by its USHORT length.</summary>
    public void Token(byte token, Action<TdsWriter> body)
    {
        var inner = new TdsWriter();
        body(inner);
        Byte(token); UShort((ushort)inner.S.Length); inner.S.WriteTo(S);
    }
}

sealed class TdsReader
{
    readonly byte[] b; public int P;
    public TdsReader(byte[] data, int pos = 0) { b = data; P = pos; }
    public bool End => P >= b.Length;
    void Need(int n) { if (P + n > b.Length) throw new SqlError(4002, "The incoming tabular data stream (TDS) protocol stream is incorrect. The stream ended unexpectedly."); }
    public byte Byte() { Need(1); return b[P++]; }
    public byte Peek() { Need(1); return b[P]; }
    public ushort UShort() { Need(2); var v = BitConverter.ToUInt16(b, P); P += 2; return v; }
    public uint UInt() { Need(4); var v = BitConverter.ToUInt32(b, P); P += 4; return v; }
    public ulong ULong() { Need(8); var v = BitConverter.ToUInt64(b, P); P += 8; return v; }
    public byte[] Bytes(int n) { Need(n); var v = b[P..(P + n)]; P += n; return v; }
    public void Skip(int n) { Need(n); P += n; }
    public string BVarChar() => Encoding.Unicode.GetString(Bytes(Byte() * 2));
    public string USVarChar() => Encoding.Unicode.GetString(Bytes(UShort() * 2));
}
