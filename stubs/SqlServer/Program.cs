// SQL Server stand-in (stubs/SqlServer). It is not SQL Server: SQL Server cannot be had on these
// machines, so this small console program listens on 127.0.0.1 and speaks the part of TDS 7.4 that
// Mono's System.Data.SqlClient uses for parts 004 and 009 (login, SQL batches, sp_executesql and
// stored-procedure RPCs, transactions, the command builder's key-info batch, errors). The work itself
// is done by SQLite through Microsoft.Data.Sqlite: one database per catalog, built fresh at each start
// from <script folder>/<catalog>.sql (see Sql.cs). Any login is accepted.
// Usage: dotnet stubs/SqlServer/bin/Debug/SqlServer.dll <port> <script folder>
// It prints "SqlServer stand-in listening on 127.0.0.1:<port>" once it accepts connections.
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using Microsoft.Data.Sqlite;

static class Program
{
    static void Main(string[] args)
    {
        int port = int.Parse(args[0]);
        string folder = args.Length > 1 ? args[1] : "database";
        string work = Path.Combine(Path.GetTempPath(), "sqlserver-standin-" + port);
        if (Directory.Exists(work)) Directory.Delete(work, true);
        Directory.CreateDirectory(work);
        foreach (string file in Directory.GetFiles(folder, "*.sql"))
        {
            try { Catalog.Load(file, work); }
            catch (Exception e)
            {
                Console.Error.WriteLine("SqlServer stand-in: " + Path.GetFileName(file) + ": " + e.Message);
                Environment.Exit(1);
            }
        }
        var listener = new TcpListener(IPAddress.Loopback, port);
        listener.Start();
        Console.WriteLine("SqlServer stand-in listening on 127.0.0.1:" + port);
        while (true)
        {
            TcpClient client = listener.AcceptTcpClient();
            new Thread(() => new Session(client).Run()) { IsBackground = true }.Start();
        }
    }
}

// One client connection: packets in, tokens out.
partial class Session
{
    static readonly byte[] Collation = { 0x09, 0x04, 0xD0, 0x00, 0x34 }; // SQL_Latin1_General_CP1_CI_AS
    const byte DoneTok = 0xFD, DoneInProc = 0xFF, DoneProc = 0xFE;
    const ushort DoneMore = 1, DoneError = 2, DoneCount = 0x10;

    readonly TcpClient client;
    readonly Stream net;
    MemoryStream buf = new MemoryStream();
    BinaryWriter w;
    Catalog cat;
    SqliteConnection db;
    SqliteTransaction tx;
    long txId, lastTxId;

    public Session(TcpClient c) { client = c; net = c.GetStream(); w = new BinaryWriter(buf, Encoding.Unicode); }

    public void Run()
    {
        try
        {
            while (true)
            {
                int type, status;
                byte[] msg = ReadMessage(out type, out status);
                if (msg == null) break;
                // A reset-connection flag only rolls back an open transaction, and does so without
                // telling the client; SQL Server also resets the session's other state, such as
                // SET options and temporary tables.
                if ((status & 0x08) != 0) EndTransaction(false, false); // pooled connection reused
                var r = new BinaryReader(new MemoryStream(msg), Encoding.Unicode);
                switch (type)
                {
                    // The pre-login reply is the same fixed bytes whatever options the client
                    // sent, where SQL Server builds its reply from the client's request and its
                    // own settings.
                    case 0x12: w.Write(new byte[] { 0, 0, 0x1A, 0, 6, 1, 0, 0x20, 0, 1, 2, 0, 0x21, 0, 1, 3, 0, 0x22, 0, 0, 4, 0, 0x22, 0, 1, 0xFF, 0x0B, 0, 0x0C, 0x34, 0, 0, 2, 0, 0 }); break;
                    case 0x10: Login(msg); break;
                    case 0x01: SkipHeaders(r); Execute(Encoding.Unicode.GetString(msg, (int)r.BaseStream.Position, msg.Length - (int)r.BaseStream.Position), null, false); break;
                    case 0x03: SkipHeaders(r); Rpc(r); break;
                    case 0x0E: SkipHeaders(r); Tm(r); break;
                    case 0x06: Done(DoneTok, 0x20, 0, 0); break;
                    default: Error(50000, "Unsupported request type " + type); Done(DoneTok, DoneError, 0, 0); break;
                }
                Flush();
            }
        }
        catch (Exception) { } // a connection that breaks off or sends what this stand-in does not read ends alone
        finally
        {
            if (tx != null) tx.Dispose();
            if (db != null) db.Dispose();
            client.Close();
        }
    }

    // ---- packets ----
    byte[] ReadMessage(out int type, out int status)
    {
        type = status = 0;
        var msg = new MemoryStream();
        var head = new byte[8];
        bool first = true;
        while (true)
        {
            if (!ReadFull(head, 8)) return null;
            if (first) { type = head[0]; status = head[1]; first = false; }
            int len = (head[2] << 8 | head[3]) - 8;
            var body = new byte[len];
            if (!ReadFull(body, len)) return null;
            msg.Write(body, 0, len);
            if ((head[1] & 1) != 0) return msg.ToArray();
        }
    }

    bool ReadFull(byte[] b, int n)
    {
        for (int off = 0; off < n;)
        {
            int k = net.Read(b, off, n - off);
            if (k <= 0) return false;
            off += k;
        }
        return true;
    }

    void Flush()
    {
        w.Flush();
        byte[] data = buf.ToArray();
        buf.SetLength(0);
        int off = 0;
        byte id = 1;
        do
        {
            int n = Math.Min(8000 - 8, data.Length - off);
            bool last = off + n >= data.Length;
            net.Write(new byte[] { 4, (byte)(last ? 1 : 0), (byte)((n + 8) >> 8), (byte)(n + 8), 0, 0, id++, 0 }, 0, 8);
            net.Write(data, off, n);
            off += n;
        } while (off < data.Length);
    }

    static void SkipHeaders(BinaryReader r)
    {
        int total = r.ReadInt32();
        r.BaseStream.Position = total;
    }

    // ---- login ----
    void Login(byte[] m)
    {
        int off = BitConverter.ToUInt16(m, 68), len = BitConverter.ToUInt16(m, 70);
        string name = Encoding.Unicode.GetString(m, off, len * 2);
        if (!Catalog.All.TryGetValue(name, out cat))
        {
            Error(4060, "Cannot open database \"" + name + "\" requested by the login. The login failed.", 11);
            Done(DoneTok, DoneError, 0, 0);
            return;
        }
        db = cat.Open();
        // Only the collation change and the login acknowledgement are sent; SQL Server also
        // reports the database, language and packet size in its login reply.
        w.Write((byte)0xE3); w.Write((ushort)8); w.Write((byte)7); w.Write((byte)5); w.Write(Collation); w.Write((byte)0);
        string prog = "Microsoft SQL Server";
        w.Write((byte)0xAD); w.Write((ushort)(10 + prog.Length * 2));
        w.Write((byte)1); w.Write(new byte[] { 0x74, 0, 0, 4 });
        BVarChar(prog);
        w.Write(new byte[] { 0x0B, 0, 0x0C, 0x34 });
        Done(DoneTok, 0, 0, 0);
    }

    // ---- transactions (TM request) ----
    void Tm(BinaryReader r)
    {
        ushort kind = r.ReadUInt16();
        try
        {
            // The isolation level and the name in a begin request are never read, so every
            // transaction is a plain SQLite one whatever level the client asked for.
            if (kind == 5) // begin
            {
                EndTransaction(false, true);
                tx = db.BeginTransaction();
                txId = ++lastTxId;
                w.Write((byte)0xE3); w.Write((ushort)11); w.Write((byte)8); w.Write((byte)8); w.Write(txId); w.Write((byte)0);
            }
            else if (kind == 7) EndTransaction(true, true);
            else if (kind == 8 && r.ReadByte() == 0) EndTransaction(false, true);
            // A rollback that names a savepoint, and any other request kind, gets a plain DONE and
            // changes nothing, where SQL Server would roll back to the savepoint or carry out the
            // request.
            Done(DoneTok, 0, 0, 0);
        }
        catch (Exception e) { Error(ErrorNumber(e), e.Message); Done(DoneTok, DoneError, 0, 0); }
    }

    void EndTransaction(bool commit, bool tell)
    {
        if (tx == null) return;
        if (commit) tx.Commit(); else tx.Rollback();
        tx.Dispose();
        tx = null;
        if (tell) { w.Write((byte)0xE3); w.Write((ushort)11); w.Write((byte)(commit ? 9 : 10)); w.Write((byte)0); w.Write((byte)8); w.Write(txId); }
        txId = 0;
    }

    // ---- RPC: sp_executesql or a procedure created by a script ----
    void Rpc(BinaryReader r)
    {
        ushort nameLen = r.ReadUInt16();
        // Only procedure id 10 is known by number; any other id becomes "?" and fails as an
        // unknown procedure, where SQL Server runs such system procedures as sp_prepare and
        // sp_execute.
        string proc = nameLen == 0xFFFF ? (r.ReadUInt16() == 10 ? "sp_executesql" : "?") : new string(r.ReadChars(nameLen));
        r.ReadUInt16(); // option flags
        var args = new List<KeyValuePair<string, object>>();
        while (r.BaseStream.Position < r.BaseStream.Length)
        {
            string name = new string(r.ReadChars(r.ReadByte()));
            // The status byte, which marks output parameters, is skipped: no output values come
            // back, and EndRpc always reports return status 0.
            r.ReadByte(); // status
            object v;
            try { v = ReadValue(r); }
            catch (NotSupportedException e) { Error(50000, e.Message); Done(DoneInProc, DoneError, 0, 0); EndRpc(); return; }
            args.Add(new KeyValuePair<string, object>(name.ToLowerInvariant(), v));
        }
        if (proc.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase))
        {
            var ps = new Dictionary<string, object>();
            for (int i = 2; i < args.Count; i++) ps[args[i].Key] = args[i].Value;
            Execute((string)args[0].Value, ps, true);
            EndRpc();
            return;
        }
        Proc p;
        if (!cat.Procs.TryGetValue(Catalog.BareName(proc), out p))
        {
            Error(2812, "Could not find stored procedure '" + proc + "'.");
            Done(DoneInProc, DoneError, 0, 0);
            EndRpc();
            return;
        }
        var given = new Dictionary<string, object>();
        foreach (var a in args) given[a.Key] = a.Value;
        var bound = new Dictionary<string, object>();
        foreach (var d in p.Params)
        {
            object v;
            // A parameter that has no default and was not sent becomes NULL, where SQL Server
            // fails the call; parameters sent by position, without a name, match nothing here.
            bound[d.Key] = given.TryGetValue(d.Key, out v) ? v : d.Value;
        }
        Execute(p.Body, bound, true);
        EndRpc();
    }

    void EndRpc()
    {
        w.Write((byte)0x79); w.Write(0);
        Done(DoneProc, 0, 0xE0, 0);
    }

    // An RPC parameter value, as SQLite should get it.
    static object ReadValue(BinaryReader r)
    {
        byte t = r.ReadByte();
        switch (t)
        {
            case 0x26: case 0x68: case 0x6D: case 0x6F:
                {
                    r.ReadByte();
                    int len = r.ReadByte();
                    if (len == 0) return DBNull.Value;
                    byte[] b = r.ReadBytes(len);
                    if (t == 0x26) return len == 1 ? b[0] : len == 2 ? BitConverter.ToInt16(b, 0) : len == 4 ? BitConverter.ToInt32(b, 0) : BitConverter.ToInt64(b, 0);
                    if (t == 0x68) return b[0] != 0 ? 1L : 0L;
                    if (t == 0x6D) return len == 4 ? BitConverter.ToSingle(b, 0) : BitConverter.ToDouble(b, 0);
                    DateTime d = len == 4
                        ? new DateTime(1900, 1, 1).AddDays(BitConverter.ToUInt16(b, 0)).AddMinutes(BitConverter.ToUInt16(b, 2))
                        : new DateTime(1900, 1, 1).AddDays(BitConverter.ToInt32(b, 0)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(b, 4) * 10 / 3.0));
                    return Sql.DateText(d);
                }
            case 0x6A: case 0x6C:
                {
                    r.ReadByte(); r.ReadByte();
                    byte scale = r.ReadByte();
                    int len = r.ReadByte();
                    if (len == 0) return DBNull.Value;
                    byte sign = r.ReadByte();
                    var mag = new byte[16];
                    Array.Copy(r.ReadBytes(len - 1), mag, len - 1);
                    decimal m = new decimal(BitConverter.ToInt32(mag, 0), BitConverter.ToInt32(mag, 4), BitConverter.ToInt32(mag, 8), sign == 0, scale);
                    return m == decimal.Truncate(m) ? (object)(long)m : (double)m;
                }
            case 0xE7: case 0xEF: case 0xA7: case 0xAF:
                {
                    ushort max = r.ReadUInt16();
                    r.ReadBytes(5);
                    byte[] b;
                    if (max == 0xFFFF)
                    {
                        if (r.ReadUInt64() == ulong.MaxValue) return DBNull.Value;
                        var ms = new MemoryStream();
                        for (uint n; (n = r.ReadUInt32()) != 0;) ms.Write(r.ReadBytes((int)n), 0, (int)n);
                        b = ms.ToArray();
                    }
                    else
                    {
                        ushort len = r.ReadUInt16();
                        if (len == 0xFFFF) return DBNull.Value;
                        b = r.ReadBytes(len);
                    }
                    return t == 0xE7 || t == 0xEF ? Encoding.Unicode.GetString(b) : Encoding.Latin1.GetString(b);
                }
            case 0x23: case 0x63: // text, ntext: Mono's SqlClient sends a statement over 4000 characters as ntext
                {
                    r.ReadInt32(); r.ReadBytes(5);
                    int len = r.ReadInt32();
                    if (len == -1) return DBNull.Value;
                    byte[] b = r.ReadBytes(len);
                    return t == 0x63 ? Encoding.Unicode.GetString(b) : Encoding.Latin1.GetString(b);
                }
            default:
                throw new NotSupportedException("The stand-in takes no parameter of TDS type 0x" + t.ToString("x2"));
        }
    }

    // ---- tokens ----
    void BVarChar(string s) { w.Write((byte)s.Length); w.Write(Encoding.Unicode.GetBytes(s)); }
    void UsVarChar(string s) { w.Write((ushort)s.Length); w.Write(Encoding.Unicode.GetBytes(s)); }

    void Done(byte token, ushort status, ushort cmd, long count)
    {
        w.Write(token); w.Write(status); w.Write(cmd); w.Write(count);
    }

    void Error(int number, string msg, byte cls = 16)
    {
        string server = "standin";
        w.Write((byte)0xAA);
        w.Write((ushort)(4 + 1 + 1 + 2 + msg.Length * 2 + 1 + server.Length * 2 + 1 + 4));
        w.Write(number); w.Write((byte)1); w.Write(cls);
        UsVarChar(msg); BVarChar(server); BVarChar(""); w.Write(1);
    }

    static int ErrorNumber(Exception e)
    {
        string m = e.Message;
        if (m.Contains("UNIQUE constraint")) return 2627;
        if (m.Contains("no such table")) return 208;
        if (m.Contains("no such column")) return 207;
        if (m.Contains("syntax error")) return 102;
        return 50000;
    }
}
