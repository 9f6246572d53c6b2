// One client connection of the SQL Server stand-in: TDS 7.4 packets in, SQLite underneath.
using System.Globalization;
using System.Net.Sockets;
using System.Text;
using Microsoft.Data.Sqlite;

public sealed class TdsSession
{
    private const byte DoneMore = 0x01, DoneError = 0x02, DoneCount = 0x10, DoneAttn = 0x20;
    private static readonly byte[] Collation = { 0x09, 0x04, 0xD0, 0x00, 0x34 };

    private readonly TcpClient client;
    private readonly NetworkStream stream;
    private readonly SqliteConnection db;
    private int packetSize = 4096;
    private bool fmtOnly, browse;

    public TdsSession(TcpClient client, string file)
    {
        this.client = client;
        this.stream = client.GetStream();
        this.db = new SqliteConnection("Data Source=" + file + ";Default Timeout=30");
        this.db.Open();
        SqlTranslator.Register(this.db);
    }

    public void Run()
    {
        try
        {
            while (true)
            {
                byte type;
                byte[] data = this.ReadMessage(out type);
                if (data == null) break;
                switch (type)
                {
                    case 0x12: this.Send(this.PreLogin()); break;
                    case 0x10: this.Send(this.Login(data)); break;
                    case 0x01: this.Send(this.Batch(data)); break;
                    case 0x03: this.Send(this.Rpc(data)); break;
                    // Attention is acknowledged with DONE_ATTN, but each request is handled to its
                    // end before the next message is read, so there is never a running statement
                    // to cancel.
                    case 0x06: this.Send(Done(0xFD, DoneAttn, 0, 0)); break;
                    // A transaction manager request gets a bare DONE and changes nothing, so
                    // BEGIN, COMMIT and ROLLBACK sent this way have no effect here, unlike SQL
                    // Server.
                    case 0x0E: this.Send(Done(0xFD, 0, 0, 0)); break;
                }
            }
        }
        catch (IOException) { }
        catch (SocketException) { }
        finally
        {
            this.db.Dispose();
            this.client.Close();
        }
    }

    private byte[] ReadMessage(out byte type)
    {
        var all = new MemoryStream();
        type = 0;
        var head = new byte[8];
        while (true)
        {
            if (!this.ReadFull(head)) return null;
            type = head[0];
            var body = new byte[(head[2] << 8 | head[3]) - 8];
            if (!this.ReadFull(body)) return null;
            all.Write(body, 0, body.Length);
            if ((head[1] & 1) != 0) return all.ToArray();
        }
    }

    private bool ReadFull(byte[] buf)
    {
        int got = 0;
        while (got < buf.Length)
        {
            int n = this.stream.Read(buf, got, buf.Length - got);
            if (n <= 0) return false;
            got += n;
        }
        return true;
    }

    private void Send(byte[] payload)
    {
        int max = this.packetSize - 8, off = 0;
        byte id = 1;
        do
        {
            int n = Math.Min(max, payload.Length - off);
            var p = new byte[n + 8];
            p[0] = 0x04;
            p[1] = (byte)(off + n >= payload.Length ? 1 : 0);
            p[2] = (byte)((n + 8) >> 8);
            p[3] = (byte)(n + 8);
            p[6] = id++;
            Array.Copy(payload, off, p, 8, n);
            this.stream.Write(p, 0, p.Length);
            off += n;
        }
        while (off < payload.Length);
    }

    private byte[] PreLogin()
    {
        // VERSION, ENCRYPTION (not supported: the login and all after it go in the clear), MARS.
        var w = new TdsWriter();
        w.U8(0x00); w.U16BE(16); w.U16BE(6);
        w.U8(0x01); w.U16BE(22); w.U16BE(1);
        w.U8(0x04); w.U16BE(23); w.U16BE(1);
        w.U8(0xFF);
        w.Bytes(new byte[] { 11, 0, 0x0C, 0x38, 0, 0 });
        w.U8(0x02);
        w.U8(0x00);
        return w.ToArray();
    }

    private byte[] Login(byte[] d)
    {
        // Any user and password are accepted without a check, and the requested database name only
        // goes back in the ENVCHANGE reply: every session uses the same SQLite file.
        int off = d[68] | d[69] << 8, len = d[70] | d[71] << 8;
        string database = len > 0 ? Encoding.Unicode.GetString(d, off, len * 2) : "MCU";
        int size = BitConverter.ToInt32(d, 8);
        if (size >= 512 && size <= 32767) this.packetSize = size;
        var w = new TdsWriter();
        EnvChange(w, 1, Encoding.Unicode.GetBytes(database), Encoding.Unicode.GetBytes("master"), true);
        EnvChange(w, 7, Collation, new byte[0], false);
        EnvChange(w, 4, Encoding.Unicode.GetBytes(this.packetSize.ToString()), Encoding.Unicode.GetBytes("4096"), true);
        byte[] prog = Encoding.Unicode.GetBytes("Microsoft SQL Server");
        w.U8(0xAD);
        w.U16((ushort)(1 + 4 + 1 + prog.Length + 4));
        w.U8(1);
        w.Bytes(new byte[] { 0x74, 0x00, 0x00, 0x04 });
        w.U8((byte)(prog.Length / 2));
        w.Bytes(prog);
        w.Bytes(new byte[] { 11, 0, 0x0C, 0x38 });
        w.Bytes(Done(0xFD, 0, 0, 0));
        return w.ToArray();
    }

    private static void EnvChange(TdsWriter w, byte type, byte[] now, byte[] old, bool chars)
    {
        w.U8(0xE3);
        w.U16((ushort)(1 + 1 + now.Length + 1 + old.Length));
        w.U8(type);
        w.U8((byte)(chars ? now.Length / 2 : now.Length));
        w.Bytes(now);
        w.U8((byte)(chars ? old.Length / 2 : old.Length));
        w.Bytes(old);
    }

    private static byte[] Done(byte token, ushort status, ushort cmd, long count)
    {
        var w = new TdsWriter();
        w.U8(token);
        w.U16(status);
        w.U16(cmd);
        w.U64((ulong)count);
        return w.ToArray();
    }

    private byte[] Batch(byte[] d)
    {
        int headers = BitConverter.ToInt32(d, 0);
        string sql = Encoding.Unicode.GetString(d, headers, d.Length - headers);
        var w = new TdsWriter();
        int lastDone = this.Execute(sql, new Dictionary<string, object>(), w, 0xFD);
        if (lastDone == -1)
        {
            w.Bytes(Done(0xFD, 0, 0, 0));
        }
        else if (lastDone >= 0)
        {
            w.Patch(lastDone, (byte)(w.ByteAt(lastDone) & ~DoneMore));
        }
        return w.ToArray();
    }

    private byte[] Rpc(byte[] d)
    {
        var r = new TdsReader(d);
        r.Pos = BitConverter.ToInt32(d, 0);
        ushort nameLen = r.U16();
        string proc = nameLen == 0xFFFF ? "#" + r.U16() : r.Chars(nameLen);
        r.U16();
        var values = new List<KeyValuePair<string, object>>();
        while (r.Pos < d.Length)
        {
            string name = r.Chars(r.U8());
            r.U8();
            values.Add(new KeyValuePair<string, object>(name, r.TypedValue()));
        }
        var w = new TdsWriter();
        // Only sp_executesql, by name or as procedure id 10, is run; SQL Server's other system
        // procedures, such as sp_prepare or sp_execute, get error 2812 here.
        if (proc != "#10" && !proc.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase))
        {
            Error(w, 2812, "Could not find stored procedure '" + proc + "'.");
            w.Bytes(Done(0xFE, DoneError, 0, 0));
            return w.ToArray();
        }
        var prms = new Dictionary<string, object>();
        // The parameter definition string in values[1] is ignored, output parameters are never
        // sent back, and the return status is always 0.
        for (int i = 2; i < values.Count; i++) prms[values[i].Key] = values[i].Value;
        // SET options inside sp_executesql last only for that call, as in SQL Server.
        bool fmtOnlyBefore = this.fmtOnly, browseBefore = this.browse;
        bool failed = this.Execute(Convert.ToString(values[0].Value), prms, w, 0xFF) == -2;
        this.fmtOnly = fmtOnlyBefore;
        this.browse = browseBefore;
        w.U8(0x79);
        w.U32(0);
        w.Bytes(Done(0xFE, (ushort)(failed ? DoneError : 0), 0, 0));
        return w.ToArray();
    }

    /// <summary>
    /// Runs each statement, writing its results; returns the position of the last DONE's status,
    /// -1 when there was none, -2 after an error.
    /// </summary>
    private int Execute(string sql, Dictionary<string, object> prms, TdsWriter w, byte doneToken)
    {
        int last = -1;
        foreach (string statement in SqlTranslator.Split(sql))
        {
            if (SqlTranslator.SetOption(statement, ref this.fmtOnly, ref this.browse))
            {
                continue;
            }
            try
            {
                string q = SqlTranslator.Translate(statement);
                using (var cmd = new SqliteCommand(q, this.db))
                {
                    foreach (var p in prms)
                    {
                        if (q.IndexOf(p.Key, StringComparison.OrdinalIgnoreCase) >= 0)
                        {
                            cmd.Parameters.AddWithValue(p.Key, SqlTranslator.ToSqlite(p.Value));
                        }
                    }
                    if (SqlTranslator.IsQuery(q))
                    {
                        using (var reader = cmd.ExecuteReader())
                        {
                            var types = this.ColMetadata(reader, w);
                            long n = 0;
                            // Under FMTONLY a query still runs and only its rows are withheld, and
                            // statements that are not queries run in full, whereas SQL Server runs
                            // nothing under FMTONLY and returns metadata only.
                            while (!this.fmtOnly && reader.Read())
                            {
                                w.U8(0xD1);
                                for (int i = 0; i < types.Length; i++) WriteValue(w, types[i], reader.IsDBNull(i) ? null : reader.GetValue(i));
                                n++;
                            }
                            last = w.Length + 1;
                            w.Bytes(Done(doneToken, DoneMore | DoneCount, 0xC1, n));
                        }
                    }
                    else
                    {
                        int n = cmd.ExecuteNonQuery();
                        bool dml = SqlTranslator.IsDml(q);
                        last = w.Length + 1;
                        w.Bytes(Done(doneToken, (ushort)(DoneMore | (dml ? DoneCount : 0)), 0, dml ? n : 0));
                    }
                }
            }
            catch (SqliteException e)
            {
                var err = SqlTranslator.MapError(e);
                Error(w, err.Key, err.Value);
                w.Bytes(Done(doneToken, DoneError, 0, 0));
                // Any error ends the rest of the batch here, whereas in SQL Server many errors,
                // such as a duplicate key, end only the failing statement and the batch goes on.
                return -2;
            }
        }
        return last;
    }

    private static void Error(TdsWriter w, int number, string message)
    {
        byte[] msg = Encoding.Unicode.GetBytes(message), server = Encoding.Unicode.GetBytes("SqlServerStandIn");
        w.U8(0xAA);
        w.U16((ushort)(4 + 1 + 1 + 2 + msg.Length + 1 + server.Length + 1 + 4));
        w.U32((uint)number);
        w.U8(1);
        w.U8(16);
        w.U16((ushort)(msg.Length / 2));
        w.Bytes(msg);
        w.U8((byte)(server.Length / 2));
        w.Bytes(server);
        w.U8(0);
        w.U32(1);
    }

    private enum Col { Int8, Int16, Int32, Int64, Bit, Float, DateTime, NVarChar, VarBinary }

    private Col[] ColMetadata(SqliteDataReader reader, TdsWriter w)
    {
        int count = reader.FieldCount;
        var types = new Col[count];
        w.U8(0x81);
        w.U16((ushort)count);
        for (int i = 0; i < count; i++)
        {
            string decl;
            try { decl = reader.GetDataTypeName(i); } catch (Exception) { decl = ""; }
            types[i] = Map(decl);
            w.U32(0);
            // Every column is flagged nullable whatever its declaration, where SQL Server reports
            // each column's real nullability.
            w.U16(0x0001 | 0x0008);
            switch (types[i])
            {
                case Col.Int8: w.U8(0x26); w.U8(1); break;
                case Col.Int16: w.U8(0x26); w.U8(2); break;
                case Col.Int32: w.U8(0x26); w.U8(4); break;
                case Col.Int64: w.U8(0x26); w.U8(8); break;
                case Col.Bit: w.U8(0x68); w.U8(1); break;
                case Col.Float: w.U8(0x6D); w.U8(8); break;
                case Col.DateTime: w.U8(0x6F); w.U8(8); break;
                case Col.NVarChar: w.U8(0xE7); w.U16(8000); w.Bytes(Collation); break;
                case Col.VarBinary: w.U8(0xA5); w.U16(0xFFFF); break;
            }
            string name = reader.GetName(i);
            w.U8((byte)name.Length);
            w.Bytes(Encoding.Unicode.GetBytes(name));
        }
        if (this.browse)
        {
            this.BrowseInfo(reader, w);
        }
        return types;
    }

    /// <summary>TABLENAME and COLINFO: base tables, base columns and key columns.</summary>
    private void BrowseInfo(SqliteDataReader reader, TdsWriter w)
    {
        var schema = reader.GetSchemaTable();
        var tables = new List<string>();
        var info = new TdsWriter();
        for (int i = 0; i < reader.FieldCount; i++)
        {
            var row = schema.Rows[i];
            string table = row["BaseTableName"] as string, column = row["BaseColumnName"] as string;
            byte status = 0, tableNum = 0;
            if (string.IsNullOrEmpty(table))
            {
                status = 0x04;
            }
            else
            {
                if (!tables.Contains(table)) tables.Add(table);
                tableNum = (byte)(tables.IndexOf(table) + 1);
                if (row["IsKey"] is bool key && key) status |= 0x08;
                if (!string.Equals(column, reader.GetName(i), StringComparison.Ordinal)) status |= 0x20;
            }
            info.U8((byte)(i + 1));
            info.U8(tableNum);
            info.U8(status);
            if ((status & 0x20) != 0)
            {
                info.U8((byte)column.Length);
                info.Bytes(Encoding.Unicode.GetBytes(column));
            }
        }
        var names = new TdsWriter();
        foreach (string t in tables)
        {
            names.U8(1);
            names.U16((ushort)t.Length);
            names.Bytes(Encoding.Unicode.GetBytes(t));
        }
        w.U8(0xA4);
        w.U16((ushort)names.Length);
        w.Bytes(names.ToArray());
        w.U8(0xA5);
        w.U16((ushort)info.Length);
        w.Bytes(info.ToArray());
    }

    private static Col Map(string decl)
    {
        string t = (decl ?? "").ToLowerInvariant();
        if (t.StartsWith("tinyint")) return Col.Int8;
        if (t.StartsWith("smallint")) return Col.Int16;
        if (t.StartsWith("bigint")) return Col.Int64;
        if (t.StartsWith("int")) return Col.Int32;
        if (t.StartsWith("bit")) return Col.Bit;
        if (t.Contains("date") || t.Contains("time")) return Col.DateTime;
        // Decimal, numeric and money columns are sent as float, and every date or time type as
        // datetime, so SQL Server's exact decimals and wider date types are not kept.
        if (t.Contains("float") || t.Contains("real") || t.Contains("double") || t.Contains("decimal") || t.Contains("numeric") || t.Contains("money")) return Col.Float;
        if (t.Contains("binary") || t.Contains("image")) return Col.VarBinary;
        return Col.NVarChar;
    }

    private static void WriteValue(TdsWriter w, Col type, object v)
    {
        try
        {
            switch (type)
            {
                case Col.Int8: if (v == null) w.U8(0); else { w.U8(1); w.U8(Convert.ToByte(v)); } return;
                case Col.Int16: if (v == null) w.U8(0); else { w.U8(2); w.U16((ushort)Convert.ToInt16(v)); } return;
                case Col.Int32: if (v == null) w.U8(0); else { w.U8(4); w.U32((uint)Convert.ToInt32(v)); } return;
                case Col.Int64: if (v == null) w.U8(0); else { w.U8(8); w.U64((ulong)Convert.ToInt64(v)); } return;
                case Col.Bit: if (v == null) w.U8(0); else { w.U8(1); w.U8((byte)(Convert.ToInt64(v) != 0 ? 1 : 0)); } return;
                case Col.Float: if (v == null) w.U8(0); else { w.U8(8); w.Bytes(BitConverter.GetBytes(Convert.ToDouble(v, CultureInfo.InvariantCulture))); } return;
                case Col.DateTime:
                    DateTime dt;
                    if (v == null || !DateTime.TryParse(Convert.ToString(v, CultureInfo.InvariantCulture), CultureInfo.InvariantCulture, DateTimeStyles.None, out dt))
                    {
                        w.U8(0);
                        return;
                    }
                    w.U8(8);
                    w.U32((uint)(dt.Date - new DateTime(1900, 1, 1)).Days);
                    w.U32((uint)Math.Round(dt.TimeOfDay.TotalMilliseconds * 0.3));
                    return;
                case Col.NVarChar:
                    if (v == null) { w.U16(0xFFFF); return; }
                    string s = v is byte[] b ? Convert.ToBase64String(b) : Convert.ToString(v, CultureInfo.InvariantCulture);
                    // Longer text is cut to 4000 characters, where SQL Server would send an
                    // nvarchar(max) value in full.
                    if (s.Length > 4000) s = s.Substring(0, 4000);
                    w.U16((ushort)(s.Length * 2));
                    w.Bytes(Encoding.Unicode.GetBytes(s));
                    return;
                case Col.VarBinary:
                    if (v == null) { w.U64(ulong.MaxValue); return; }
                    byte[] data = v as byte[] ?? Encoding.UTF8.GetBytes(Convert.ToString(v, CultureInfo.InvariantCulture));
                    w.U64((ulong)data.Length);
                    if (data.Length > 0) { w.U32((uint)data.Length); w.Bytes(data); }
                    w.U32(0);
                    return;
            }
        }
        catch (Exception e) when (e is FormatException || e is OverflowException || e is InvalidCastException)
        {
            WriteValue(w, type, null);
        }
    }
}

public sealed class TdsWriter
{
    private readonly MemoryStream m = new MemoryStream();
    public int Length => (int)this.m.Length;
    public void U8(byte v) => this.m.WriteByte(v);
    public void U16(ushort v) { this.U8((byte)v); this.U8((byte)(v >> 8)); }
    public void U16BE(ushort v) { this.U8((byte)(v >> 8)); this.U8((byte)v); }
    public void U32(uint v) { this.U16((ushort)v); this.U16((ushort)(v >> 16)); }
    public void U64(ulong v) { this.U32((uint)v); this.U32((uint)(v >> 32)); }
    public void Bytes(byte[] b) => this.m.Write(b, 0, b.Length);
    public byte ByteAt(int pos) => this.m.GetBuffer()[pos];
    public void Patch(int pos, byte v) => this.m.GetBuffer()[pos] = v;
    public byte[] ToArray() => this.m.ToArray();
}

public sealed class TdsReader
{
    private readonly byte[] d;
    public int Pos;
    public TdsReader(byte[] d) { this.d = d; }
    public byte U8() => this.d[this.Pos++];
    public ushort U16() { ushort v = BitConverter.ToUInt16(this.d, this.Pos); this.Pos += 2; return v; }
    public uint U32() { uint v = BitConverter.ToUInt32(this.d, this.Pos); this.Pos += 4; return v; }
    public byte[] Take(int n) { var b = new byte[n]; Array.Copy(this.d, this.Pos, b, 0, n); this.Pos += n; return b; }
    public string Chars(int n) => Encoding.Unicode.GetString(this.Take(n * 2));

    private byte[] Plp()
    {
        ulong total = BitConverter.ToUInt64(this.d, this.Pos);
        this.Pos += 8;
        if (total == ulong.MaxValue) return null;
        var all = new MemoryStream();
        for (uint n = this.U32(); n > 0; n = this.U32()) all.Write(this.Take((int)n), 0, (int)n);
        return all.ToArray();
    }

    /// <summary>A TYPE_INFO followed by its value, as an RPC parameter carries it.</summary>
    public object TypedValue()
    {
        byte type = this.U8();
        switch (type)
        {
            case 0x26: case 0x68: case 0x6D: case 0x6F: case 0x6E:
                {
                    this.U8();
                    int n = this.U8();
                    if (n == 0) return null;
                    byte[] b = this.Take(n);
                    switch (type)
                    {
                        case 0x68: return b[0] != 0;
                        case 0x6D: return n == 4 ? BitConverter.ToSingle(b, 0) : BitConverter.ToDouble(b, 0);
                        case 0x6E: return (n == 4 ? BitConverter.ToInt32(b, 0) : (long)BitConverter.ToUInt32(b, 0) << 32 | BitConverter.ToUInt32(b, 4)) / 10000m;
                        case 0x6F:
                            return n == 4
                                ? new DateTime(1900, 1, 1).AddDays(BitConverter.ToUInt16(b, 0)).AddMinutes(BitConverter.ToUInt16(b, 2))
                                : new DateTime(1900, 1, 1).AddDays(BitConverter.ToInt32(b, 0)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(b, 4) / 0.3));
                        default: return n == 1 ? b[0] : n == 2 ? BitConverter.ToInt16(b, 0) : n == 4 ? BitConverter.ToInt32(b, 0) : (object)BitConverter.ToInt64(b, 0);
                    }
                }
            case 0x6A: case 0x6C:
                {
                    this.U8(); this.U8();
                    byte scale = this.U8();
                    int n = this.U8();
                    if (n == 0) return null;
                    bool positive = this.U8() == 1;
                    byte[] mag = this.Take(n - 1);
                    var big = new System.Numerics.BigInteger(mag.Concat(new byte[] { 0 }).ToArray());
                    decimal v = (decimal)big / (decimal)Math.Pow(10, scale);
                    return positive ? v : -v;
                }
            case 0xE7: case 0xA7: case 0xEF: case 0xAF: case 0xA5: case 0xAD:
                {
                    ushort max = this.U16();
                    bool text = type == 0xE7 || type == 0xA7 || type == 0xEF || type == 0xAF;
                    if (text) this.Take(5);
                    byte[] b;
                    if (max == 0xFFFF) b = this.Plp();
                    else
                    {
                        ushort n = this.U16();
                        b = n == 0xFFFF ? null : this.Take(n);
                    }
                    if (b == null) return null;
                    if (!text) return b;
                    return type == 0xE7 || type == 0xEF ? Encoding.Unicode.GetString(b) : Encoding.Latin1.GetString(b);
                }
            case 0x2A: case 0x28:
                {
                    int scale = type == 0x2A ? this.U8() : 0;
                    int n = this.U8();
                    if (n == 0) return null;
                    byte[] b = this.Take(n);
                    int tl = n - 3;
                    ulong ticks = 0;
                    for (int i = tl - 1; i >= 0; i--) ticks = ticks << 8 | b[i];
                    int days = b[tl] | b[tl + 1] << 8 | b[tl + 2] << 16;
                    return new DateTime(1, 1, 1).AddDays(days).AddTicks((long)(ticks * Math.Pow(10, 7 - scale)));
                }
            default:
                throw new NotSupportedException("parameter type 0x" + type.ToString("X2"));
        }
    }
}
