// Stand-in for SQL Server, for tests and local runs (SQL Server cannot be had here): listens on 127.0.0.1 and
// speaks enough TDS 7.4, unencrypted, for System.Data.SqlClient, running what it receives on SQLite files.
// Usage: SqlServer <port> <dataFolder> [script.sql ...]
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Text.RegularExpressions;
using Microsoft.Data.Sqlite;

namespace SqlServerStandIn;

static class Program
{
    static int Main(string[] args)
    {
        if (args.Length < 2 || !int.TryParse(args[0], out int port))
        {
            Console.Error.WriteLine("usage: SqlServer <port> <dataFolder> [script.sql ...]");
            return 2;
        }
        var cat = new Catalogs(args[1]);
        foreach (var script in args.Skip(2))
            if (!RunScript(cat, script)) return 1;
        var listener = new TcpListener(IPAddress.Loopback, port);
        listener.Start();
        Console.WriteLine($"SQL Server stand-in listening on 127.0.0.1:{port}, data in {cat.Folder}");
        int spid = 50;
        while (true)
        {
            var client = listener.AcceptTcpClient();
            var c = new Connection(client, cat, (ushort)Interlocked.Increment(ref spid));
            new Thread(c.Serve) { IsBackground = true }.Start();
        }
    }

    /// <summary>Runs a T-SQL script split on GO. A leading CREATE DATABASE of a database that exists skips the script
    /// (already made); a leading USE of a missing database creates it.</summary>
    static bool RunScript(Catalogs cat, string path)
    {
        var batches = TSql.SplitGo(File.ReadAllText(path));
        var first = batches.Count > 0 ? TSql.Tokenize(batches[0]) : new List<Tok>();
        if (first.Count > 2 && first[0].Is("CREATE") && first[1].Is("DATABASE") && cat.Find(first[2].T) != null)
        {
            Console.WriteLine($"{path}: database {first[2].T} already exists, script skipped");
            return true;
        }
        if (first.Count > 1 && first[0].Is("USE") && cat.Find(first[1].T) == null) cat.Create(first[1].T);
        using var s = new Session(cat, "master");
        for (int i = 0; i < batches.Count; i++)
        {
            try { s.Batch(batches[i]); }
            catch (Exception e)
            {
                Console.Error.WriteLine($"{path}: batch {i + 1}: {Connection.ToError(e).Message}");
                return false;
            }
        }
        Console.WriteLine($"{path}: {batches.Count} batch(es) run");
        return true;
    }
}

/// <summary>One client: reads TDS messages, answers them.</summary>
sealed class Connection : ISink
{
    const int PacketSize = 4096;
    const byte TypeBatch = 0x01, TypeRpc = 0x03, TypeAttention = 0x06, TypeTm = 0x0E, TypeLogin7 = 0x10, TypePrelogin = 0x12, TypeReply = 0x04;
    const ushort DoneMore = 0x01, DoneError = 0x02, DoneCount = 0x10, DoneAttn = 0x20;

    static readonly bool Trace = Environment.GetEnvironmentVariable("SQLSTANDIN_TRACE") == "1";
    readonly TcpClient client;
    readonly NetworkStream net;
    readonly Catalogs cat;
    readonly ushort spid;
    Session session;
    TdsWriter w = new();
    bool inProc;
    (byte Token, ushort Status, ushort Cmd, long Count)? pendingDone;

    public Connection(TcpClient c, Catalogs catalogs, ushort id) { client = c; net = c.GetStream(); cat = catalogs; spid = id; }

    public void Serve()
    {
        try
        {
            while (true)
            {
                var msg = ReadMessage(out byte type, out byte status);
                if (msg == null) break;
                w = new TdsWriter();
                pendingDone = null;
                switch (type)
                {
                    case TypePrelogin: Prelogin(); break;
                    case TypeLogin7: Login(msg); break;
                    case TypeAttention:
                        if (Trace) Console.Error.WriteLine($"spid {spid} attention");
                        // The attention is answered at once with a DONE carrying the attention
                        // flag; messages are handled one at a time on this thread, so no running
                        // batch is interrupted by it as SQL Server would cancel one.
                        Done(0xFD, DoneAttn, 0, 0);
                        break;
                    default:
                        if (session == null) return;
                        if ((status & 0x18) != 0)
                        {
                            if (Trace) Console.Error.WriteLine($"spid {spid} reset connection");
                            session.Reset((status & 0x10) != 0);
                            Env(18, Array.Empty<byte>(), Array.Empty<byte>());
                        }
                        Request(type, msg);
                        break;
                }
                Send(w.S.ToArray());
            }
        }
        catch (IOException) { }
        catch (ObjectDisposedException) { }
        catch (Exception e) { Console.Error.WriteLine($"spid {spid}: {e}"); }
        finally { session?.Dispose(); client.Dispose(); }
    }

    // ------------------------------------------------------------------ packets

    byte[] ReadMessage(out byte type, out byte status)
    {
        type = status = 0;
        var body = new MemoryStream();
        var h = new byte[8];
        bool first = true;
        while (true)
        {
            if (!ReadFull(h, 8)) return null;
            if (first) { type = h[0]; status = h[1]; first = false; }
            int len = h[2] << 8 | h[3];
            var p = new byte[len - 8];
            if (!ReadFull(p, p.Length)) return null;
            body.Write(p);
            if ((h[1] & 0x01) != 0) return body.ToArray();
        }
    }

    bool ReadFull(byte[] b, int n)
    {
        for (int o = 0; o < n;)
        {
            int r = net.Read(b, o, n - o);
            if (r <= 0) return false;
            o += r;
        }
        return true;
    }

    void Send(byte[] data)
    {
        byte id = 1;
        int o = 0;
        do
        {
            int n = Math.Min(PacketSize - 8, data.Length - o);
            var p = new byte[n + 8];
            p[0] = TypeReply;
            p[1] = (byte)(o + n >= data.Length ? 0x01 : 0x00);
            p[2] = (byte)((n + 8) >> 8); p[3] = (byte)(n + 8);
            p[4] = (byte)(spid >> 8); p[5] = (byte)spid;
            p[6] = id++;
            Array.Copy(data, o, p, 8, n);
            net.Write(p);
            o += n;
        } while (o < data.Length);
    }

    // ------------------------------------------------------------------ prelogin and login

    void Prelogin()
    {
        // options: VERSION 15.0.2000, ENCRYPTION = not supported, INSTOPT ok, THREADID, MARS off
        var opts = new (byte Token, byte[] Data)[]
        {
            (0, new byte[] { 15, 0, 0x07, 0xD0, 0, 0 }), (1, new byte[] { 2 }), (2, new byte[] { 0 }),
            (3, BitConverter.GetBytes((uint)spid)), (4, new byte[] { 0 })
        };
        int offset = opts.Length * 5 + 1;
        foreach (var (token, data) in opts)
        {
            w.Byte(token); w.Byte((byte)(offset >> 8)); w.Byte((byte)offset); w.Byte(0); w.Byte((byte)data.Length);
            offset += data.Length;
        }
        w.Byte(0xFF);
        foreach (var o in opts) w.Bytes(o.Data);
    }

    void Login(byte[] msg)
    {
        var r = new TdsReader(msg);
        string Field(int at)
        {
            r.P = at; int off = r.UShort(), len = r.UShort();
            return Encoding.Unicode.GetString(msg, off, len * 2);
        }
        // Only the user name and database are read from the login record, so any password is
        // accepted, whereas SQL Server checks the credentials and fails a wrong login with error
        // 18456.
        string user = Field(40), database = Field(68);
        try
        {
            session = new Session(cat, database) { Out = this, Kill = client.Dispose };
        }
        catch (Exception e)
        {
            var err = ToError(e);
            Error(err.Number, err.Message);
            Error(18456, $"Login failed for user '{user}'.");
            Done(0xFD, DoneError, 0, 0);
            return;
        }
        Env(1, Encoding.Unicode.GetBytes(session.Database), Encoding.Unicode.GetBytes("master"), true);
        Env(7, TdsType.Collation, Array.Empty<byte>());
        // The packet size is fixed at 4096 whatever the client asked for in its login record,
        // where SQL Server grants the requested size within its configured limits.
        Env(4, Encoding.Unicode.GetBytes(PacketSize.ToString()), Encoding.Unicode.GetBytes(PacketSize.ToString()), true);
        Info(5701, $"Changed database context to '{session.Database}'.");
        w.Token(0xAD, b =>
        {
            b.Byte(1);
            b.Bytes(new byte[] { 0x74, 0x00, 0x00, 0x04 });
            b.BVarChar("Microsoft SQL Server");
            b.Bytes(new byte[] { 15, 0, 0x07, 0xD0 });
        });
        Done(0xFD, 0, 0, 0);
    }

    // ------------------------------------------------------------------ requests

    void Request(byte type, byte[] msg)
    {
        var r = new TdsReader(msg);
        r.P = (int)r.UInt(); // ALL_HEADERS (transaction descriptor, request count): the session keeps its own state
        inProc = type == TypeRpc;
        List<(string Name, byte Status, TdsType Type, object Value)> rpc = null;
        Dictionary<string, object> outVars = null;
        try
        {
            switch (type)
            {
                case TypeBatch:
                    session.Vars = new(StringComparer.OrdinalIgnoreCase);
                    string text = Encoding.Unicode.GetString(msg, r.P, msg.Length - r.P);
                    if (Trace) Console.Error.WriteLine($"spid {spid} batch: {text}");
                    session.Batch(text);
                    break;
                case TypeTm:
                    if (Trace) Console.Error.WriteLine($"spid {spid} transaction request {msg[r.P]}");
                    Tm(r);
                    break;
                case TypeRpc:
                    int nameLen = r.UShort();
                    string proc = nameLen == 0xFFFF ? (r.UShort() == 10 ? "sp_executesql" : "?") : Encoding.Unicode.GetString(r.Bytes(nameLen * 2));
                    r.UShort(); // option flags
                    rpc = new();
                    while (!r.End && r.Peek() != 0x80 && r.Peek() != 0xFF)
                    {
                        string name = r.BVarChar();
                        byte status = r.Byte();
                        var ti = TdsType.ReadInfo(r);
                        rpc.Add((name, status, ti, ti.ReadValue(r)));
                    }
                    if (!r.End) throw new SqlError(40000, "The SQL Server stand-in takes one RPC call per request.");
                    if (Trace) Console.Error.WriteLine($"spid {spid} rpc {proc}: " + string.Join(", ", rpc.Select(p => $"{p.Name}={(Values.ToText(p.Value) is var v && v.Length > 200 ? v[..200] + "..." : v)}")));
                    if (proc.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase))
                    {
                        if (rpc.Count == 0) throw new SqlError(201, "Procedure or function 'sp_executesql' expects parameter '@statement', which was not supplied.");
                        session.Vars = rpc.Skip(2).ToDictionary(p => p.Name, p => p.Value, StringComparer.OrdinalIgnoreCase);
                        session.Batch(Values.ToText(rpc[0].Value));
                        outVars = session.Vars;
                    }
                    else if (proc == "?") throw new SqlError(2812, "The SQL Server stand-in runs sp_executesql and procedures made with CREATE PROCEDURE only.");
                    else outVars = session.Call(proc, rpc.Select(p => (p.Name, p.Value)).ToList());
                    break;
                default:
                    throw new SqlError(40000, $"The SQL Server stand-in does not take TDS messages of type {type}.");
            }
        }
        catch (Exception e)
        {
            var err = ToError(e);
            FlushDone(true);
            Error(err.Number, err.Message);
            Done(inProc ? (byte)0xFE : (byte)0xFD, DoneError, 0, 0);
            return;
        }
        if (type == TypeRpc)
        {
            FlushDone(true);
            // The return status is always 0 here, whereas SQL Server sends the value the procedure
            // passed to RETURN.
            w.Byte(0x79); w.UInt(0); // RETURNSTATUS
            for (int i = 0; i < rpc.Count; i++)
            {
                var p = rpc[i];
                if ((p.Status & 0x01) == 0) continue;
                w.Byte(0xAC);
                w.UShort((ushort)i); w.BVarChar(p.Name); w.Byte(0x01); w.UInt(0); w.UShort(0x01);
                p.Type.WriteInfo(w);
                p.Type.WriteValue(w, outVars != null && outVars.TryGetValue(p.Name, out var v) ? v : p.Value);
            }
            Done(0xFE, 0, 0, 0);
        }
        else if (pendingDone != null) FlushDone(false);
        else Done(0xFD, 0, 0, 0);
    }

    void Tm(TdsReader r)
    {
        switch (r.UShort())
        {
            case 5: session.BeginTran(); break;                                     // TM_BEGIN_XACT
            case 7: r.BVarChar(); session.CommitTran(); Again(r); break;             // TM_COMMIT_XACT
            case 8: r.BVarChar(); if (session.TranCount > 0) session.RollbackTran(); Again(r); break; // TM_ROLLBACK_XACT
            // A save point request is accepted and ignored, and a rollback naming a save point
            // (case 8) rolls back the whole transaction; SQL Server records the save point and
            // rolls back only to it.
            case 9: break;                                                           // TM_SAVE_XACT
            default: throw new SqlError(40000, "The SQL Server stand-in does not take distributed transactions.");
        }
    }

    void Again(TdsReader r)
    {
        if (!r.End && (r.Byte() & 0x01) != 0) session.BeginTran(); // fBeginXact: begin a new one at once
    }

    public static SqlError ToError(Exception e)
    {
        if (e is SqlError s) return s;
        if (e is not SqliteException q) return new SqlError(50000, e.Message);
        var m = Regex.Match(q.Message, @"^SQLite Error \d+: '(.*)'\.?$", RegexOptions.Singleline);
        string msg = m.Success ? m.Groups[1].Value : q.Message;
        if ((m = Regex.Match(msg, @"^no such table: (?:main\.)?(.*)$")).Success) return new SqlError(208, $"Invalid object name '{m.Groups[1].Value}'.");
        if ((m = Regex.Match(msg, @"^no such column: (.*)$")).Success) return new SqlError(207, $"Invalid column name '{m.Groups[1].Value}'.");
        if ((m = Regex.Match(msg, @"^near (.*): syntax error$")).Success) return new SqlError(102, $"Incorrect syntax near {m.Groups[1].Value.Replace('"', '\'')}.");
        if ((m = Regex.Match(msg, @"^(?:table|view|index) (.*) already exists$")).Success) return new SqlError(2714, $"There is already an object named '{m.Groups[1].Value.Trim('"')}' in the database.");
        if (msg.StartsWith("UNIQUE constraint failed")) return new SqlError(2627, "Violation of PRIMARY KEY or UNIQUE constraint: cannot insert duplicate key (" + msg + ").");
        if ((m = Regex.Match(msg, @"^NOT NULL constraint failed: (.*)$")).Success) return new SqlError(515, $"Cannot insert the value NULL into column '{m.Groups[1].Value}'; column does not allow nulls.");
        return new SqlError(50000, msg);
    }

    // ------------------------------------------------------------------ tokens

    void Error(int number, string message, byte cls = 16) => w.Token(cls == 0 ? (byte)0xAB : (byte)0xAA, b =>
    {
        b.UInt((uint)number); b.Byte(1); b.Byte(cls);
        // State is always 1 and the server name, procedure name and line number go out empty or 0,
        // where SQL Server fills them in for the failing statement.
        b.USVarChar(message); b.BVarChar(""); b.BVarChar(""); b.UInt(0);
    });

    void Info(int number, string message) => Error(number, message, 0);

    void Env(byte type, byte[] now, byte[] before, bool chars = false) => w.Token(0xE3, b =>
    {
        b.Byte(type);
        b.Byte((byte)(chars ? now.Length / 2 : now.Length)); b.Bytes(now);
        b.Byte((byte)(chars ? before.Length / 2 : before.Length)); b.Bytes(before);
    });

    void Done(byte token, ushort status, ushort cmd, long count)
    {
        w.Byte(token); w.UShort(status); w.UShort(cmd); w.ULong((ulong)count);
    }

    void FlushDone(bool more)
    {
        if (pendingDone is not { } d) return;
        pendingDone = null;
        Done(d.Token, (ushort)(d.Status | (more ? DoneMore : 0)), d.Cmd, d.Count);
    }

    public void Done(ushort curCmd, long? count)
    {
        FlushDone(true);
        pendingDone = (inProc ? (byte)0xFF : (byte)0xFD, count.HasValue ? DoneCount : (ushort)0, curCmd, count ?? 0);
    }

    public void DatabaseChanged(string from, string to)
    {
        FlushDone(true);
        Env(1, Encoding.Unicode.GetBytes(to), Encoding.Unicode.GetBytes(from), true);
        Info(5701, $"Changed database context to '{to}'.");
    }

    public void Transaction(byte envType, ulong id)
    {
        FlushDone(true);
        var d = BitConverter.GetBytes(id);
        if (envType == 8) Env(8, d, Array.Empty<byte>()); else Env(envType, Array.Empty<byte>(), d);
    }

    public void Result(ResultSet rs)
    {
        FlushDone(true);
        bool browse = session.Browse;
        var tables = rs.Cols.Where(c => c.BaseTable != null).Select(c => c.BaseTable).Distinct(StringComparer.OrdinalIgnoreCase).ToList();
        w.Byte(0x81);
        w.UShort((ushort)rs.Cols.Count);
        foreach (var c in rs.Cols)
        {
            bool ro = c.Expression || c.Identity || c.BaseTable == null;
            ushort flags = (ushort)((c.Nullable ? 0x01 : 0) | (ro ? 0 : 0x08) | (c.Identity ? 0x10 : 0) | (c.Expression ? 0x20 : 0) | (browse && c.Key ? 0x4000 : 0));
            w.UInt(0); w.UShort(flags);
            c.Type.WriteInfo(w);
            w.BVarChar(c.Name);
        }
        if (browse)
        {
            w.Token(0xA4, b => { foreach (var t in tables) { b.Byte(1); b.USVarChar(t); } });
            w.Token(0xA5, b =>
            {
                for (int i = 0; i < rs.Cols.Count; i++)
                {
                    var c = rs.Cols[i];
                    int tn = c.BaseTable == null ? 0 : tables.FindIndex(t => t.Equals(c.BaseTable, StringComparison.OrdinalIgnoreCase)) + 1;
                    bool diff = tn > 0 && !c.Name.Equals(c.BaseColumn, StringComparison.Ordinal);
                    b.Byte((byte)(i + 1)); b.Byte((byte)tn);
                    b.Byte((byte)((tn == 0 ? 0x04 : 0) | (c.Key && tn > 0 ? 0x08 : 0) | (diff ? 0x20 : 0)));
                    if (diff) b.BVarChar(c.BaseColumn);
                }
            });
        }
        foreach (var row in rs.Rows)
        {
            w.Byte(0xD1);
            for (int i = 0; i < rs.Cols.Count; i++)
            {
                // A value for which the column type's writer throws SqlError is sent as NULL,
                // where SQL Server fails the statement with a conversion error instead of
                // returning the row.
                try { rs.Cols[i].Type.WriteValue(w, row[i]); }
                catch (SqlError) { rs.Cols[i].Type.WriteValue(w, DBNull.Value); }
            }
        }
    }
}
