// Stands in for SQL Server: the TDS 7.x side (PRELOGIN, LOGIN7, SQL batch, RPC, transaction requests, result tokens).
using System.Net.Sockets;
using System.Numerics;
using System.Text;

namespace SqlServerStandIn;

/// <summary>One client connection: reads TDS messages, runs them on the engine, writes the token stream back.</summary>
class TdsConnection
{
    /// <summary>
    /// Speaks enough TDS for a client library: it reads whole messages, hands batches, RPC calls
    /// and transaction requests to the engine, and writes results back as token streams. Unlike SQL
    /// Server, it offers no encryption, checks no credentials and answers each message only after
    /// it has run to completion.
    /// </summary>
    const byte PktBatch = 0x01, PktRpc = 0x03, PktReply = 0x04, PktAttention = 0x06, PktLogin7 = 0x10, PktTm = 0x0E, PktPrelogin = 0x12;
    const ushort DoneMore = 0x01, DoneError = 0x02, DoneCount = 0x10, DoneAttn = 0x20;
    const int PacketSize = 4096;
    static readonly byte[] Collation = { 0x09, 0x04, 0xD0, 0x00, 0x34 };   // SQL_Latin1_General_CP1_CI_AS
    static readonly Encoding Ansi = Encoding.GetEncoding(1252);

    readonly NetworkStream mStream;
    readonly Engine mEngine;
    readonly Client mClient = new Client();
    readonly MemoryStream mOut = new MemoryStream();

    public TdsConnection(TcpClient client, Engine engine)
    {
        mStream = client.GetStream();
        mEngine = engine;
    }

    public void Run()
    {
        try
        {
            while (true)
            {
                var (type, status, data) = ReadMessage();
                if (type < 0) break;
                // A pooled connection handed out again carries the reset flag on its next request.
                if ((status & 0x18) != 0) mEngine.Reset(mClient);
                var rd = new Reader(data);
                switch (type)
                {
                    case PktPrelogin: Prelogin(); break;
                    case PktLogin7: Login(rd); break;
                    case PktBatch: SkipHeaders(rd); Send(mEngine.RunBatch(mClient, rd.Rest()), false); break;
                    case PktRpc: SkipHeaders(rd); Rpc(rd); break;
                    case PktTm: SkipHeaders(rd); Transaction(rd); break;
                    case PktAttention: Done(0xFD, DoneAttn, 0, 0); Flush(); break;
                    default: throw new InvalidDataException("unknown TDS packet type " + type);
                }
            }
        }
        catch (Exception ex) when (ex is IOException || ex is SocketException || ex is ObjectDisposedException) { }
        catch (Exception ex) { Console.Error.WriteLine("connection dropped: " + ex); }
        finally
        {
            mEngine.Reset(mClient);
            mStream.Dispose();
        }
    }

    (int, byte, byte[]) ReadMessage()
    {
        var msg = new MemoryStream();
        var head = new byte[8];
        int type = -1; byte status = 0;
        while (true)
        {
            if (!ReadFull(head)) return (-1, 0, null);
            if (type < 0) { type = head[0]; status = head[1]; }
            var body = new byte[((head[2] << 8) | head[3]) - 8];
            if (!ReadFull(body)) return (-1, 0, null);
            msg.Write(body);
            if ((head[1] & 0x01) != 0) return (type, status, msg.ToArray());
        }
    }

    bool ReadFull(byte[] buf)
    {
        int got = 0;
        while (got < buf.Length)
        {
            int n = mStream.Read(buf, got, buf.Length - got);
            if (n == 0) return false;
            got += n;
        }
        return true;
    }

    static void SkipHeaders(Reader rd)
    {
        // ALL_HEADERS: a total length (itself included) and the headers, none of which the stand-in needs.
        int len = (int)rd.U32();
        rd.Pos += len - 4;
    }

    // ---------------------------------------------------------------- login

    void Prelogin()
    {
        // VERSION, ENCRYPTION (not supported: the login comes in clear), INSTOPT, THREADID, MARS, terminator.
        byte[][] opts = { new byte[] { 11, 0, 0x0C, 0x38, 0, 0 }, new byte[] { 2 }, new byte[] { 0 }, new byte[0], new byte[] { 0 } };
        var w = new BinaryWriter(mOut);
        int offset = opts.Length * 5 + 1;
        for (int i = 0; i < opts.Length; i++)
        {
            w.Write((byte)i); WriteU16BE(w, offset); WriteU16BE(w, opts[i].Length);
            offset += opts[i].Length;
        }
        w.Write((byte)0xFF);
        foreach (var o in opts) w.Write(o);
        Flush();
    }

    void Login(Reader rd)
    {
        rd.Pos = 4;
        uint version = rd.U32();
        // User name and password are never read, so any login succeeds. The database name is taken
        // as given, where SQL Server refuses a login to an unknown database.
        string db = LoginString(rd, 68);
        if (db.Length == 0) db = "WELNONO";
        EnvChange(1, db, "master");
        EnvChange(2, "us_english", "");
        // The packet size is always announced as 4096, whatever size the client asked for in
        // LOGIN7.
        EnvChange(4, PacketSize.ToString(), PacketSize.ToString());
        // Collation: binary new value, empty old value.
        Token(0xE3, b => { b.Write((byte)7); b.Write((byte)5); b.Write(Collation); b.Write((byte)0); });
        uint ack = version == 0x72090002 || version == 0x730B0003 ? version : 0x74000004;
        Token(0xAD, b =>
        {
            b.Write((byte)1);
            b.Write((byte)(ack >> 24)); b.Write((byte)(ack >> 16)); b.Write((byte)(ack >> 8)); b.Write((byte)ack);
            BVarChar(b, "Microsoft SQL Server");
            b.Write(new byte[] { 11, 0, 0x0C, 0x38 });
        });
        Done(0xFD, 0, 0, 0);
        Flush();
    }

    static string LoginString(Reader rd, int at)
    {
        rd.Pos = at;
        int offset = rd.U16(), chars = rd.U16();
        rd.Pos = offset;
        return rd.Unicode(chars);
    }

    // ---------------------------------------------------------------- RPC

    void Rpc(Reader rd)
    {
        string name;
        int nameLen = rd.U16();
        if (nameLen == 0xFFFF)
        {
            int id = rd.U16();
            // Of SQL Server's fixed procedure ids, only sp_executesql is named here. Others, such
            // as sp_prepexec, reach the engine under a placeholder name.
            name = id == 10 ? "sp_executesql" : "procedure id " + id;
        }
        else name = rd.Unicode(nameLen);
        rd.U16();   // option flags
        var prms = new List<KeyValuePair<string, object>>();
        while (rd.Pos < rd.Data.Length)
        {
            string pname = rd.Unicode(rd.Byte());
            // The output flag is ignored, and no RETURNVALUE tokens are ever sent, so OUTPUT
            // parameters get no values back, unlike SQL Server.
            rd.Byte();  // status flags
            prms.Add(new KeyValuePair<string, object>(pname, ReadTypedValue(rd)));
        }
        Send(mEngine.RunRpc(mClient, name, prms), true);
    }

    /// <summary>TYPE_INFO followed by the value, as the client sends parameters; returns a .NET value or null.</summary>
    static object ReadTypedValue(Reader rd)
    {
        byte type = rd.Byte();
        switch (type)
        {
            case 0x26: case 0x68: case 0x6D: case 0x6E: case 0x6F: case 0x24: // INTN BITN FLTN MONEYN DATETIMN GUID
                {
                    rd.Byte();
                    int len = rd.Byte();
                    if (len == 0) return null;
                    var v = rd.Take(len);
                    switch (type)
                    {
                        case 0x26: return len == 1 ? v[0] : len == 2 ? BitConverter.ToInt16(v) : len == 4 ? BitConverter.ToInt32(v) : BitConverter.ToInt64(v);
                        case 0x68: return v[0] != 0;
                        case 0x6D: return len == 4 ? BitConverter.ToSingle(v) : BitConverter.ToDouble(v);
                        case 0x6E: return len == 4 ? BitConverter.ToInt32(v) / 10000m : (((long)BitConverter.ToInt32(v) << 32) | BitConverter.ToUInt32(v, 4)) / 10000m;
                        case 0x24: return new Guid(v).ToString().ToUpperInvariant();
                        default:
                            if (len == 4) return new DateTime(1900, 1, 1).AddDays(BitConverter.ToUInt16(v)).AddMinutes(BitConverter.ToUInt16(v, 2));
                            return new DateTime(1900, 1, 1).AddDays(BitConverter.ToInt32(v)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(v, 4) * 10 / 3.0));
                    }
                }
            case 0x6A: case 0x6C: // DECIMALN NUMERICN
                {
                    rd.Byte(); rd.Byte(); int scale = rd.Byte();
                    int len = rd.Byte();
                    if (len == 0) return null;
                    bool positive = rd.Byte() == 1;
                    var mag = new BigInteger(rd.Take(len - 1), isUnsigned: true);
                    decimal d = (decimal)mag / (decimal)BigInteger.Pow(10, scale);
                    return positive ? d : -d;
                }
            case 0xA7: case 0xAF: case 0xE7: case 0xEF: case 0xA5: case 0xAD: // (N)VARCHAR (N)CHAR VARBINARY BINARY
                {
                    int max = rd.U16();
                    bool text = type != 0xA5 && type != 0xAD;
                    if (text) rd.Take(5);
                    byte[] v;
                    if (max == 0xFFFF) v = ReadPlp(rd);
                    else
                    {
                        int len = rd.U16();
                        v = len == 0xFFFF ? null : rd.Take(len);
                    }
                    if (v == null) return null;
                    if (!text) return v;
                    return type == 0xE7 || type == 0xEF ? Encoding.Unicode.GetString(v) : Ansi.GetString(v);
                }
            case 0x23: case 0x63: case 0x22: // TEXT NTEXT IMAGE
                {
                    rd.U32();
                    if (type != 0x22) rd.Take(5);
                    uint len = rd.U32();
                    if (len == 0xFFFFFFFF) return null;
                    var v = rd.Take((int)len);
                    return type == 0x22 ? v : type == 0x63 ? Encoding.Unicode.GetString(v) : Ansi.GetString(v);
                }
            // Date, time, datetime2 and datetimeoffset parameters end here and drop the
            // connection, although SQL Server accepts them.
            default: throw new InvalidDataException("unsupported parameter type 0x" + type.ToString("X2"));
        }
    }

    static byte[] ReadPlp(Reader rd)
    {
        ulong total = rd.U64();
        if (total == ulong.MaxValue) return null;
        var ms = new MemoryStream();
        for (uint chunk = rd.U32(); chunk != 0; chunk = rd.U32()) ms.Write(rd.Take((int)chunk));
        return ms.ToArray();
    }

    // ---------------------------------------------------------------- transaction manager requests

    void Transaction(Reader rd)
    {
        int request = rd.U16();
        // 5 begin, 7 commit, 8 rollback; commit and rollback may ask to begin a new one at once.
        if (request == 5) Send(mEngine.RunTm(mClient, "BEGIN"), false);
        else if (request == 7 || request == 8)
        {
            rd.Unicode(rd.Byte());
            bool beginNew = rd.Pos < rd.Data.Length && (rd.Byte() & 1) != 0;
            string end = request == 7 ? "COMMIT" : "ROLLBACK";
            Send(beginNew ? mEngine.RunTm(mClient, end, "BEGIN") : mEngine.RunTm(mClient, end), false);
        }
        else Send(new List<Outcome> { new Outcome { Error = "Transaction manager request " + request + " is not supported.", ErrorNo = 50000 } }, false);
    }

    // ---------------------------------------------------------------- writing tokens

    /// <summary>One token run per statement (DONE, or DONEINPROC inside a procedure), then the closing DONE or DONEPROC.</summary>
    void Send(List<Outcome> results, bool rpc)
    {
        bool failed = false;
        foreach (var r in results)
        {
            if (r.TranEnv != 0)
                Token(0xE3, b =>
                {
                    b.Write(r.TranEnv);
                    if (r.TranEnv == 8) { b.Write((byte)8); b.Write(r.TranId); b.Write((byte)0); }
                    else { b.Write((byte)0); b.Write((byte)8); b.Write(r.TranId); }
                });
            if (r.Error != null)
            {
                failed = true;
                Token(0xAA, b =>
                {
                    b.Write(r.ErrorNo); b.Write((byte)1); b.Write((byte)16);
                    b.Write((ushort)r.Error.Length); b.Write(Encoding.Unicode.GetBytes(r.Error));
                    BVarChar(b, "WELNONO"); BVarChar(b, r.Proc ?? ""); b.Write(1);
                });
            }
            if (r.Result != null) WriteResult(r.Result);
            if (r.ProcEnd)
            {
                ReturnStatus(0);
                Done(0xFE, DoneMore, 0xE0, 0);
                continue;
            }
            ushort status = (ushort)(DoneMore | (r.Error != null ? DoneError : 0) | (r.Count >= 0 ? DoneCount : 0));
            Done(rpc || r.InProc ? (byte)0xFF : (byte)0xFD, status, r.CurCmd, Math.Max(r.Count, 0));
        }
        // A procedure's own RETURN value is never passed on: the status is 0, or -6 after any
        // error.
        if (rpc) ReturnStatus(failed ? -6 : 0);
        Done(rpc ? (byte)0xFE : (byte)0xFD, failed ? DoneError : (ushort)0, 0, 0);
        Flush();
    }

    void ReturnStatus(int status)
    {
        var w = new BinaryWriter(mOut);
        w.Write((byte)0x79); w.Write(status);
    }

    void WriteResult(ResultSet rs)
    {
        var w = new BinaryWriter(mOut);
        w.Write((byte)0x81);
        w.Write((ushort)rs.Columns.Count);
        foreach (var c in rs.Columns)
        {
            w.Write(0u);            // user type
            // Every column is described as nullable, whatever the table declares.
            w.Write((ushort)1);     // nullable
            switch (c.Kind)
            {
                case Kind.Int: w.Write((byte)0x26); w.Write((byte)c.Size); break;
                case Kind.Bit: w.Write((byte)0x68); w.Write((byte)1); break;
                case Kind.DateTime: w.Write((byte)0x6F); w.Write((byte)8); break;
                case Kind.Float: w.Write((byte)0x6D); w.Write((byte)8); break;
                case Kind.Decimal: w.Write((byte)0x6A); w.Write((byte)17); w.Write((byte)c.Precision); w.Write((byte)c.Scale); break;
                case Kind.Binary: w.Write((byte)0xA5); w.Write((ushort)(c.Max ? 0xFFFF : 8000)); break;
                default: w.Write((byte)0xE7); w.Write((ushort)(c.Max ? 0xFFFF : 8000)); w.Write(Collation); break;
            }
            BVarChar(w, c.Name);
        }
        foreach (var row in rs.Rows)
        {
            w.Write((byte)0xD1);
            for (int i = 0; i < row.Length; i++) WriteValue(w, rs.Columns[i], row[i]);
        }
    }

    static void WriteValue(BinaryWriter w, Column c, object v)
    {
        bool varLen = c.Kind == Kind.Text || c.Kind == Kind.Binary;
        if (v == null)
        {
            if (!varLen) w.Write((byte)0);
            else if (c.Max) w.Write(ulong.MaxValue);
            else w.Write((ushort)0xFFFF);
            return;
        }
        switch (c.Kind)
        {
            case Kind.Int:
                w.Write((byte)c.Size);
                long l = (long)v;
                if (c.Size == 1) w.Write((byte)l); else if (c.Size == 2) w.Write((short)l); else if (c.Size == 4) w.Write((int)l); else w.Write(l);
                break;
            case Kind.Bit: w.Write((byte)1); w.Write((byte)((bool)v ? 1 : 0)); break;
            case Kind.Float: w.Write((byte)8); w.Write((double)v); break;
            case Kind.DateTime:
                {
                    var d = (DateTime)v;
                    int days = (d.Date - new DateTime(1900, 1, 1)).Days;
                    long ticks = (long)Math.Round(d.TimeOfDay.TotalMilliseconds * 0.3);
                    if (ticks >= 25920000) { days++; ticks = 0; }
                    w.Write((byte)8); w.Write(days); w.Write((uint)ticks);
                    break;
                }
            case Kind.Decimal:
                {
                    decimal d = Math.Round((decimal)v, c.Scale, MidpointRounding.AwayFromZero);
                    var mag = BigInteger.Abs(new BigInteger(d * (decimal)BigInteger.Pow(10, c.Scale)));
                    var bytes = new byte[16];
                    mag.TryWriteBytes(bytes, out _, isUnsigned: true);
                    w.Write((byte)17); w.Write((byte)(d < 0 ? 0 : 1)); w.Write(bytes);
                    break;
                }
            default:
                {
                    var bytes = v is byte[] b ? b : Encoding.Unicode.GetBytes((string)v);
                    if (!c.Max) { w.Write((ushort)bytes.Length); w.Write(bytes); break; }
                    w.Write((ulong)bytes.Length);
                    if (bytes.Length > 0) { w.Write((uint)bytes.Length); w.Write(bytes); }
                    w.Write(0u);
                    break;
                }
        }
    }

    void EnvChange(byte type, string newValue, string oldValue) =>
        Token(0xE3, b => { b.Write(type); BVarChar(b, newValue); BVarChar(b, oldValue); });

    void Done(byte token, ushort status, ushort curCmd, long count)
    {
        var w = new BinaryWriter(mOut);
        w.Write(token); w.Write(status); w.Write(curCmd); w.Write(count);
    }

    /// <summary>A token with a two-byte length before its body.</summary>
    void Token(byte token, Action<BinaryWriter> body)
    {
        var ms = new MemoryStream();
        body(new BinaryWriter(ms));
        var w = new BinaryWriter(mOut);
        w.Write(token); w.Write((ushort)ms.Length); w.Write(ms.ToArray());
    }

    static void BVarChar(BinaryWriter w, string s)
    {
        w.Write((byte)s.Length);
        w.Write(Encoding.Unicode.GetBytes(s));
    }

    static void WriteU16BE(BinaryWriter w, int v) { w.Write((byte)(v >> 8)); w.Write((byte)v); }

    /// <summary>Sends what was written as one reply message cut into packets.</summary>
    void Flush()
    {
        var data = mOut.ToArray();
        mOut.SetLength(0);
        int pos = 0;
        byte id = 1;
        do
        {
            int n = Math.Min(PacketSize - 8, data.Length - pos);
            bool last = pos + n == data.Length;
            var pkt = new byte[n + 8];
            pkt[0] = PktReply; pkt[1] = (byte)(last ? 1 : 0);
            pkt[2] = (byte)((n + 8) >> 8); pkt[3] = (byte)(n + 8);
            // The SPID bytes of the header stay zero, where SQL Server puts the session id.
            pkt[6] = id++;
            Buffer.BlockCopy(data, pos, pkt, 8, n);
            mStream.Write(pkt);
            pos += n;
        } while (pos < data.Length);
    }
}

/// <summary>Little-endian reader over one TDS message.</summary>
class Reader
{
    public readonly byte[] Data;
    public int Pos;
    public Reader(byte[] data) { Data = data; }
    public byte Byte() => Data[Pos++];
    public int U16() { int v = Data[Pos] | Data[Pos + 1] << 8; Pos += 2; return v; }
    public uint U32() { uint v = BitConverter.ToUInt32(Data, Pos); Pos += 4; return v; }
    public ulong U64() { ulong v = BitConverter.ToUInt64(Data, Pos); Pos += 8; return v; }
    public byte[] Take(int n) { var v = Data.AsSpan(Pos, n).ToArray(); Pos += n; return v; }
    public string Unicode(int chars) => Encoding.Unicode.GetString(Take(chars * 2));
    public string Rest() => Encoding.Unicode.GetString(Data, Pos, Data.Length - Pos);
}
