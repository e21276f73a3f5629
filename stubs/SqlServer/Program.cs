// Stand-in for SQL Server: a TDS 7.4 server on 127.0.0.1 that hands every statement to SQLite,
// one database file per catalog (<folder>/<catalog>.db). It speaks what Mono's SqlClient uses:
// PRELOGIN without encryption, LOGIN7, SQLBatch and RPC sp_executesql with its parameters, and
// answers with rows, row counts and errors.
//   usage: SqlServer <port> <folder>
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading.Tasks;
using Microsoft.Data.Sqlite;

/// <summary>
/// Serves each client on its own task, with its own SQLite connection opened at login: a request is
/// put back together from its packets, answered into a Writer buffer, and sent back in packets.
/// Statements reach SQLite unchanged, so any T-SQL that SQLite does not accept fails, and the error
/// carries SQLite's message.
/// </summary>
static class Program
{
    static string folder;

    static void Main(string[] args)
    {
        folder = args[1];
        var listener = new TcpListener(IPAddress.Loopback, int.Parse(args[0]));
        listener.Start();
        Console.WriteLine("SQL Server stand-in listening on 127.0.0.1:" + args[0]);
        while (true)
        {
            var client = listener.AcceptTcpClient();
            Task.Run(() => { try { Serve(client); } catch (Exception e) { Console.WriteLine(e.Message); } finally { client.Close(); } });
        }
    }

    static void Serve(TcpClient client)
    {
        var stream = client.GetStream();
        SqliteConnection db = null;
        try
        {
            while (true)
            {
                var (type, data) = ReadMessage(stream);
                if (type < 0) return;
                var reply = new Writer();
                switch (type)
                {
                    case 0x12: PreLogin(reply); break;
                    case 0x10: db = Login(data, reply); break;
                    case 0x01: Run(db, Encoding.Unicode.GetString(data, AllHeaders(data), data.Length - AllHeaders(data)), null, reply, false); break;
                    case 0x03: Rpc(db, data, reply); break;
                    case 0x06: reply.Done(0x20, 0, false); break;
                    default: reply.Error("Unsupported TDS message " + type); reply.Done(0x02, 0, false); break;
                }
                Send(stream, reply.ToArray());
            }
        }
        finally { db?.Dispose(); }
    }

    static (int, byte[]) ReadMessage(Stream stream)
    {
        var body = new MemoryStream();
        int type;
        while (true)
        {
            var head = ReadExactly(stream, 8);
            if (head == null) return (-1, null);
            type = head[0];
            body.Write(ReadExactly(stream, (head[2] << 8 | head[3]) - 8));
            if ((head[1] & 1) == 1) return (type, body.ToArray());
        }
    }

    static byte[] ReadExactly(Stream stream, int count)
    {
        var buffer = new byte[count];
        for (int read = 0, n; read < count; read += n)
            if ((n = stream.Read(buffer, read, count - read)) == 0) return null;
        return buffer;
    }

    static void Send(Stream stream, byte[] payload)
    {
        const int size = 4088;
        byte id = 1;
        for (int pos = 0; pos == 0 || pos < payload.Length; pos += size)
        {
            int len = Math.Min(size, payload.Length - pos);
            var head = new byte[] { 0x04, (byte)(pos + len >= payload.Length ? 1 : 0), (byte)((len + 8) >> 8), (byte)(len + 8), 0, 0, id++, 0 };
            stream.Write(head);
            stream.Write(payload, pos, len);
        }
        stream.Flush();
    }

    static void PreLogin(Writer w)
    {
        // VERSION, ENCRYPTION (not supported), INSTOPT, THREADID, MARS, then the data.
        byte[][] data = { new byte[] { 16, 0, 0x10, 0x00, 0, 0 }, new byte[] { 2 }, new byte[] { 0 }, new byte[4], new byte[] { 0 } };
        int offset = data.Length * 5 + 1;
        for (int i = 0; i < data.Length; i++)
        {
            w.Byte((byte)i); w.Byte((byte)(offset >> 8)); w.Byte((byte)offset); w.Byte(0); w.Byte((byte)data[i].Length);
            offset += data[i].Length;
        }
        w.Byte(0xFF);
        foreach (var d in data) w.Bytes(d);
    }

    /// <summary>
    /// Only the catalog is read from LOGIN7; user name and password are never checked, whereas SQL
    /// Server refuses a login it cannot authenticate.
    /// </summary>
    static SqliteConnection Login(byte[] data, Writer w)
    {
        string Field(int at) => Encoding.Unicode.GetString(data, BitConverter.ToUInt16(data, at), BitConverter.ToUInt16(data, at + 2) * 2);
        var catalog = Field(68);
        if (catalog == "") catalog = "master";
        // SQLite creates a missing database file when it opens it, so an unknown catalog opens
        // empty instead of failing as it would on SQL Server.
        var db = new SqliteConnection("Data Source=" + Path.Combine(folder, catalog + ".db") + ";Pooling=False");
        db.Open();
        w.EnvChange(1, catalog);
        w.Byte(0xE3); w.UShort(8); w.Byte(7); w.Byte(5); w.Bytes(new byte[] { 0x09, 0x04, 0xD0, 0x00, 0x34 }); w.Byte(0);
        w.EnvChange(4, "4096");
        var prog = Encoding.Unicode.GetBytes("SQL Server stand-in");
        w.Byte(0xAD); w.UShort(1 + 4 + 1 + prog.Length + 4); w.Byte(1); w.Bytes(new byte[] { 0x74, 0, 0, 4 });
        w.Byte((byte)(prog.Length / 2)); w.Bytes(prog); w.Bytes(new byte[] { 16, 0, 0, 0 });
        w.Done(0, 0, false);
        return db;
    }

    static int AllHeaders(byte[] data) => BitConverter.ToInt32(data, 0);

    static void Rpc(SqliteConnection db, byte[] data, Writer w)
    {
        var r = new Reader(data, AllHeaders(data));
        var nameLength = r.UShort();
        if (nameLength == 0xFFFF) r.UShort(); else r.Skip(nameLength * 2);
        r.UShort();
        var values = new List<(string, object)>();
        while (!r.End)
        {
            var name = r.BVarChar().Trim();
            r.Byte();
            values.Add((name, r.Value()));
        }
        var sql = (string)values[0].Item2;
        // The procedure name or id was skipped unread, so every RPC runs as sp_executesql; its
        // first argument is the statement, its second the parameter declarations, and only the
        // rest are bound by name.
        Run(db, sql, values.GetRange(Math.Min(2, values.Count), values.Count - Math.Min(2, values.Count)), w, true);
    }

    static void Run(SqliteConnection db, string sql, List<(string, object)> parameters, Writer w, bool rpc)
    {
        try
        {
            using var cmd = db.CreateCommand();
            cmd.CommandText = sql;
            foreach (var (name, value) in parameters ?? new List<(string, object)>())
                cmd.Parameters.AddWithValue(name, value ?? DBNull.Value);
            using var reader = cmd.ExecuteReader();
            do
            {
            if (reader.FieldCount > 0)
            {
                int rows = 0;
                var kinds = new char[reader.FieldCount];
                w.Byte(0x81); w.UShort(reader.FieldCount);
                for (int i = 0; i < reader.FieldCount; i++)
                {
                    var declared = (reader.GetDataTypeName(i) ?? "").ToUpperInvariant();
                    // Columns are typed only from their declared SQLite type name, as bigint,
                    // float or nvarchar, so dates, decimals and all other types reach the client
                    // as text.
                    kinds[i] = declared.Contains("INT") ? 'i' : declared.Contains("REAL") || declared.Contains("FLOAT") ? 'f' : 's';
                    w.Bytes(new byte[4]); w.UShort(1);
                    if (kinds[i] == 'i') { w.Byte(0x26); w.Byte(8); }
                    else if (kinds[i] == 'f') { w.Byte(0x6D); w.Byte(8); }
                    else { w.Byte(0xE7); w.UShort(8000); w.Bytes(new byte[] { 0x09, 0x04, 0xD0, 0x00, 0x34 }); }
                    w.BVarChar(reader.GetName(i));
                }
                while (reader.Read())
                {
                    rows++;
                    w.Byte(0xD1);
                    for (int i = 0; i < reader.FieldCount; i++)
                    {
                        if (reader.IsDBNull(i)) { if (kinds[i] == 's') w.UShort(0xFFFF); else w.Byte(0); }
                        else if (kinds[i] == 'i') { w.Byte(8); w.Bytes(BitConverter.GetBytes(Convert.ToInt64(reader.GetValue(i)))); }
                        else if (kinds[i] == 'f') { w.Byte(8); w.Bytes(BitConverter.GetBytes(Convert.ToDouble(reader.GetValue(i)))); }
                        else { var b = Encoding.Unicode.GetBytes(Convert.ToString(reader.GetValue(i), System.Globalization.CultureInfo.InvariantCulture)); w.UShort(b.Length); w.Bytes(b); }
                    }
                }
                w.Done(0x10, rows, true);
            }
            else w.Done(0x10, Math.Max(0, reader.RecordsAffected), true);
            } while (reader.NextResult());
            w.LastDone(rpc);
        }
        catch (Exception e)
        {
            // Every failure is sent as error 50000 at severity 16 with SQLite's text, not with the
            // number SQL Server would give for it.
            w.Error(e.Message);
            w.Done(0x02, 0, rpc);
        }
        if (rpc) { w.Byte(0x79); w.Bytes(new byte[4]); w.Byte(0xFE); w.UShort(0); w.UShort(0); w.Bytes(new byte[8]); }
    }

    class Reader
    {
        readonly byte[] d; int p;
        public Reader(byte[] data, int pos) { d = data; p = pos; }
        public bool End => p >= d.Length;
        public void Skip(int n) => p += n;
        public byte Byte() => d[p++];
        public ushort UShort() { p += 2; return BitConverter.ToUInt16(d, p - 2); }
        public int Int() { p += 4; return BitConverter.ToInt32(d, p - 4); }
        byte[] Take(int n) { p += n; return d.AsSpan(p - n, n).ToArray(); }
        public string BVarChar() => Encoding.Unicode.GetString(Take(Byte() * 2));

        public object Value()
        {
            var type = Byte();
            switch (type)
            {
                case 0x26: case 0x68: case 0x6D: case 0x6F: case 0x6E: case 0x24:
                    Byte();
                    var b = Take(Byte());
                    if (b.Length == 0) return null;
                    if (type == 0x24) return new Guid(b).ToString();
                    if (type == 0x6D) return b.Length == 4 ? BitConverter.ToSingle(b) : BitConverter.ToDouble(b);
                    if (type == 0x6F)
                        return b.Length == 8
                            ? new DateTime(1900, 1, 1).AddDays(BitConverter.ToInt32(b, 0)).AddMilliseconds(BitConverter.ToUInt32(b, 4) * 10 / 3.0).ToString("yyyy-MM-dd HH:mm:ss.fff")
                            : new DateTime(1900, 1, 1).AddDays(BitConverter.ToUInt16(b, 0)).AddMinutes(BitConverter.ToUInt16(b, 2)).ToString("yyyy-MM-dd HH:mm:ss.fff");
                    long n = 0;
                    for (int i = b.Length - 1; i >= 0; i--) n = n << 8 | b[i];
                    return b.Length == 4 ? (int)n : b.Length == 2 ? (short)n : n;
                case 0x30: return (long)Byte();
                case 0x32: return (long)Byte();
                case 0x34: return (long)BitConverter.ToInt16(Take(2));
                case 0x38: return (long)Int();
                case 0x7F: return BitConverter.ToInt64(Take(8));
                case 0xE7: case 0xA7: case 0xA5:
                    var max = UShort();
                    if (type != 0xA5) Skip(5);
                    byte[] raw;
                    if (max == 0xFFFF)
                    {
                        var total = BitConverter.ToUInt64(Take(8));
                        if (total == ulong.MaxValue) return null;
                        var ms = new MemoryStream();
                        for (int chunk; (chunk = Int()) != 0;) ms.Write(Take(chunk));
                        raw = ms.ToArray();
                    }
                    else
                    {
                        var len = UShort();
                        if (len == 0xFFFF) return null;
                        raw = Take(len);
                    }
                    return type == 0xE7 ? Encoding.Unicode.GetString(raw) : type == 0xA7 ? Encoding.UTF8.GetString(raw) : raw;
                case 0x63: case 0x23:
                    Int(); Skip(5);
                    var size = Int();
                    if (size < 0) return null;
                    return type == 0x63 ? Encoding.Unicode.GetString(Take(size)) : Encoding.UTF8.GetString(Take(size));
                // A parameter type not handled here throws out of Rpc and Serve, so the connection
                // closes with no reply instead of getting an error token.
                default: throw new NotSupportedException("TDS parameter type 0x" + type.ToString("X2"));
            }
        }
    }

    class Writer
    {
        readonly MemoryStream m = new MemoryStream();
        public byte[] ToArray() => m.ToArray();
        public void Byte(byte b) => m.WriteByte(b);
        public void Bytes(byte[] b) => m.Write(b);
        public void UShort(int v) { Byte((byte)v); Byte((byte)(v >> 8)); }
        public void BVarChar(string s) { Byte((byte)s.Length); Bytes(Encoding.Unicode.GetBytes(s)); }

        public void EnvChange(byte type, string value)
        {
            Byte(0xE3); UShort(3 + value.Length * 2); Byte(type); BVarChar(value); Byte(0);
        }

        int lastDone;

        // Only the last DONE of a reply goes without the MORE flag.
        public void LastDone(bool more) { if (!more) m.GetBuffer()[lastDone] &= 0xFE; }

        public void Done(int status, long rows, bool more)
        {
            Byte(0xFD); lastDone = (int)m.Length; UShort(status | (more ? 1 : 0)); UShort(0); Bytes(BitConverter.GetBytes(rows));
        }

        public void Error(string message)
        {
            var text = Encoding.Unicode.GetBytes(message);
            var server = Encoding.Unicode.GetBytes("stand-in");
            Byte(0xAA); UShort(4 + 1 + 1 + 2 + text.Length + 1 + server.Length + 1 + 4);
            Bytes(BitConverter.GetBytes(50000)); Byte(1); Byte(16);
            UShort(message.Length); Bytes(text); Byte((byte)(server.Length / 2)); Bytes(server); Byte(0); Bytes(new byte[4]);
        }
    }
}
