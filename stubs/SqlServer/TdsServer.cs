// Stand-in for SQL Server: a TCP server on loopback that speaks the part of TDS 7.4 that
// System.Data.SqlClient sends (PRELOGIN without encryption, LOGIN7, SQL batches and sp_executesql
// RPCs with their parameters) and answers with result sets, row counts and errors from SqliteEngine.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;

namespace SqlServer
{
    public class TdsServer
    {
        const byte SqlBatch = 0x01, Rpc = 0x03, TabularResult = 0x04, Attention = 0x06, Login7 = 0x10, PreLogin = 0x12;
        const int PacketSize = 4096;
        const ushort DoneMore = 0x01, DoneError = 0x02, DoneCount = 0x10, DoneAttention = 0x20;
        /// <summary>Latin1_General, case-insensitive (LCID 1033), as the collation sent with every string.</summary>
        static readonly byte[] Collation = { 0x09, 0x04, 0xD0, 0x00, 0x34 };

        readonly TcpListener listener;
        readonly SqliteEngine engine;

        public int Port { get; }

        TdsServer(int port)
        {
            Port = port;
            engine = new SqliteEngine(Path.Combine(Path.GetDirectoryName(new Uri(typeof(TdsServer).Assembly.CodeBase).LocalPath), "seed.sql"));
            listener = new TcpListener(IPAddress.Loopback, port);
        }

        /// <summary>Starts a server on 127.0.0.1:port with the seed's tables.</summary>
        public static TdsServer Start(int port)
        {
            var server = new TdsServer(port);
            server.listener.Start();
            new Thread(server.Listen) { IsBackground = true }.Start();
            return server;
        }

        public void Stop() => listener.Stop();

        void Listen()
        {
            while (true)
            {
                TcpClient client;
                try { client = listener.AcceptTcpClient(); }
                catch (Exception) { return; }
                new Thread(() => Serve(client)) { IsBackground = true }.Start();
            }
        }

        void Serve(TcpClient client)
        {
            using (client)
            using (var stream = client.GetStream())
            {
                try
                {
                    while (Receive(stream) is var (type, message) && message != null)
                    {
                        switch (type)
                        {
                            case PreLogin: Send(stream, PreLoginAnswer()); break;
                            case Login7: Send(stream, LoginAnswer(message)); break;
                            case SqlBatch: Send(stream, Answer(Text(message, SkipHeaders(message), message.Length), new Dictionary<string, object>(), false)); break;
                            case Rpc: Send(stream, RpcAnswer(message)); break;
                            case Attention: Send(stream, Done(0xFD, DoneAttention, 0)); break;
                            default: throw new InvalidDataException("Unsupported TDS message type " + type);
                        }
                    }
                }
                catch (IOException) { }
            }
        }

        #region packets

        /// <summary>One whole message (its packets joined), or a null message when the client has gone.</summary>
        static (byte, byte[]) Receive(Stream stream)
        {
            var message = new MemoryStream();
            byte type = 0;
            while (true)
            {
                var header = ReadExactly(stream, 8);
                if (header == null) return (0, null);
                type = header[0];
                int length = (header[2] << 8) | header[3];
                message.Write(ReadExactly(stream, length - 8), 0, length - 8);
                if ((header[1] & 0x01) != 0) return (type, message.ToArray());
            }
        }

        static byte[] ReadExactly(Stream stream, int count)
        {
            var buffer = new byte[count];
            for (int read = 0; read < count;)
            {
                int n = stream.Read(buffer, read, count - read);
                if (n == 0) return null;
                read += n;
            }
            return buffer;
        }

        static void Send(Stream stream, byte[] payload)
        {
            byte packetId = 1;
            for (int offset = 0; offset < payload.Length || offset == 0;)
            {
                int size = Math.Min(PacketSize - 8, payload.Length - offset);
                bool last = offset + size >= payload.Length;
                var packet = new byte[size + 8];
                packet[0] = TabularResult;
                packet[1] = (byte)(last ? 0x01 : 0x00);
                packet[2] = (byte)(packet.Length >> 8);
                packet[3] = (byte)packet.Length;
                // The SPID bytes stay zero in every packet, while SQL Server writes the session's
                // id there.
                packet[6] = packetId++;
                Array.Copy(payload, offset, packet, 8, size);
                stream.Write(packet, 0, packet.Length);
                offset += size;
                if (last) break;
            }
            stream.Flush();
        }

        #endregion

        #region login

        /// <summary>
        /// The answer always says encryption is not supported, so no TLS is negotiated, while SQL
        /// Server can offer or require it at this step.
        /// </summary>
        static byte[] PreLoginAnswer()
        {
            // Options: version, encryption (not supported), instance, thread id, MARS; then their data.
            var options = new (byte token, byte[] data)[]
            {
                (0x00, new byte[] { 15, 0, 0x07, 0xD0, 0, 0 }),
                (0x01, new byte[] { 0x02 }),
                (0x02, new byte[] { 0x00 }),
                (0x03, new byte[0]),
                (0x04, new byte[] { 0x00 }),
            };
            var answer = new Writer();
            int offset = options.Length * 5 + 1;
            foreach (var (token, data) in options)
            {
                answer.Byte(token);
                answer.Byte((byte)(offset >> 8)); answer.Byte((byte)offset);
                answer.Byte((byte)(data.Length >> 8)); answer.Byte((byte)data.Length);
                offset += data.Length;
            }
            answer.Byte(0xFF);
            foreach (var (_, data) in options) answer.Bytes(data);
            return answer.ToArray();
        }

        /// <summary>
        /// The user name and password in LOGIN7 are never read and every login is accepted, and the
        /// requested database is echoed back as current without checking that it exists, while SQL
        /// Server authenticates the login and refuses unknown databases.
        /// </summary>
        static byte[] LoginAnswer(byte[] login)
        {
            int databaseOffset = BitConverter.ToUInt16(login, 68), databaseLength = BitConverter.ToUInt16(login, 70);
            string database = Encoding.Unicode.GetString(login, databaseOffset, databaseLength * 2);
            var answer = new Writer();
            answer.EnvChange(1, Encoding.Unicode.GetBytes(database), Encoding.Unicode.GetBytes("master"), true);
            answer.EnvChange(7, Collation, new byte[0], false);
            // The packet size is fixed at 4096 bytes whatever the client asked for in LOGIN7,
            // while SQL Server would grant the requested size within its limits.
            answer.EnvChange(4, Encoding.Unicode.GetBytes(PacketSize.ToString()), Encoding.Unicode.GetBytes(PacketSize.ToString()), true);
            var ack = new Writer();
            ack.Byte(0x01);
            ack.Bytes(new byte[] { 0x74, 0x00, 0x00, 0x04 });
            ack.BVarChar("SQL Server stand-in");
            ack.Bytes(new byte[] { 15, 0, 0x07, 0xD0 });
            answer.Byte(0xAD);
            answer.UShort((ushort)ack.Length);
            answer.Bytes(ack.ToArray());
            answer.Bytes(Done(0xFD, 0, 0));
            return answer.ToArray();
        }

        #endregion

        #region requests

        /// <summary>Where a request's data starts, after its ALL_HEADERS.</summary>
        static int SkipHeaders(byte[] message) => BitConverter.ToInt32(message, 0);

        static string Text(byte[] message, int from, int to) => Encoding.Unicode.GetString(message, from, to - from);

        /// <summary>An RPC: sp_executesql (procedure 10) with its statement, declarations and parameters.</summary>
        byte[] RpcAnswer(byte[] message)
        {
            var reader = new Reader(message, SkipHeaders(message));
            ushort nameLength = reader.UShort();
            // Only sp_executesql sent by its procedure id is run, and a procedure called by name
            // or any other special procedure gets an error, where SQL Server would execute it.
            if (nameLength != 0xFFFF || reader.UShort() != 10)
                return Error("Only sp_executesql is supported", true);
            reader.UShort();
            var values = new List<(string name, object value)>();
            while (reader.More) values.Add(reader.Parameter());
            // The declarations string is skipped, so each parameter keeps the type it arrived with
            // on the wire, while SQL Server converts the values to the types declared there.
            var parameters = values.Skip(2).ToDictionary(p => p.name, p => p.value, StringComparer.OrdinalIgnoreCase);
            return Answer((string)values[0].value, parameters, true);
        }

        byte[] Answer(string sql, Dictionary<string, object> parameters, bool rpc)
        {
            List<StatementResult> results;
            try
            {
                results = engine.Execute(sql, parameters);
            }
            catch (Exception ex)
            {
                return Error(ex.Message, rpc);
            }
            var answer = new Writer();
            for (int i = 0; i < results.Count; i++)
            {
                if (results[i].IsQuery) answer.ResultSet(results[i]);
                bool more = rpc || i < results.Count - 1;
                answer.Bytes(Done(rpc ? (byte)0xFF : (byte)0xFD, (ushort)(DoneCount | (more ? DoneMore : 0)), results[i].Count));
            }
            if (rpc)
            {
                answer.Byte(0x79);
                answer.Int(0);
                answer.Bytes(Done(0xFE, 0, 0));
            }
            return answer.ToArray();
        }

        static byte[] Error(string message, bool rpc)
        {
            var error = new Writer();
            error.Int(50000);
            error.Byte(1);
            error.Byte(16);
            error.UShort((ushort)message.Length);
            error.Bytes(Encoding.Unicode.GetBytes(message));
            error.BVarChar("SQL Server stand-in");
            error.BVarChar("");
            error.Int(1);
            var answer = new Writer();
            answer.Byte(0xAA);
            answer.UShort((ushort)error.Length);
            answer.Bytes(error.ToArray());
            answer.Bytes(Done(rpc ? (byte)0xFE : (byte)0xFD, DoneError, 0));
            return answer.ToArray();
        }

        static byte[] Done(byte token, ushort status, long count)
        {
            var done = new Writer();
            done.Byte(token);
            done.UShort(status);
            done.UShort(0);
            done.Bytes(BitConverter.GetBytes(count));
            return done.ToArray();
        }

        #endregion

        /// <summary>Reads an RPC's parameters: name, status and TYPE_INFO, then the value.</summary>
        class Reader
        {
            readonly byte[] data;
            int at;

            public Reader(byte[] data, int at)
            {
                this.data = data;
                this.at = at;
            }

            public bool More => at < data.Length;
            public byte Byte() => data[at++];
            public ushort UShort() { at += 2; return BitConverter.ToUInt16(data, at - 2); }
            byte[] Bytes(int count) { at += count; return data.Skip(at - count).Take(count).ToArray(); }

            public (string, object) Parameter()
            {
                string name = Encoding.Unicode.GetString(Bytes(Byte() * 2));
                Byte();
                byte type = Byte();
                switch (type)
                {
                    case 0x26: // INTN
                    case 0x68: // BITN
                    case 0x6D: // FLTN
                    case 0x24: // GUID
                        Byte();
                        int length = Byte();
                        if (length == 0) return (name, DBNull.Value);
                        var value = Bytes(length);
                        if (type == 0x24) return (name, new Guid(value).ToString());
                        if (type == 0x6D) return (name, length == 4 ? BitConverter.ToSingle(value, 0) : BitConverter.ToDouble(value, 0));
                        return (name, length == 1 ? value[0] : length == 2 ? BitConverter.ToInt16(value, 0) : length == 4 ? BitConverter.ToInt32(value, 0) : BitConverter.ToInt64(value, 0));
                    case 0xE7: // NVARCHAR
                    case 0xA7: // VARCHAR
                        ushort maxLength = UShort();
                        Bytes(5);
                        var text = maxLength == 0xFFFF ? Plp() : Short();
                        return (name, text == null ? DBNull.Value : (object)(type == 0xE7 ? Encoding.Unicode.GetString(text) : Encoding.UTF8.GetString(text)));
                    default:
                        throw new InvalidDataException("Unsupported parameter type 0x" + type.ToString("X2") + " for " + name);
                }
            }

            byte[] Short()
            {
                ushort length = UShort();
                return length == 0xFFFF ? null : Bytes(length);
            }

            byte[] Plp()
            {
                ulong total = BitConverter.ToUInt64(Bytes(8), 0);
                if (total == ulong.MaxValue) return null;
                var value = new MemoryStream();
                for (int chunk; (chunk = BitConverter.ToInt32(Bytes(4), 0)) != 0;) value.Write(Bytes(chunk), 0, chunk);
                return value.ToArray();
            }
        }

        /// <summary>Writes tokens: little-endian numbers, B_VARCHARs, environment changes and result sets.</summary>
        class Writer
        {
            readonly MemoryStream data = new MemoryStream();

            public int Length => (int)data.Length;
            public byte[] ToArray() => data.ToArray();
            public void Byte(byte value) => data.WriteByte(value);
            public void Bytes(byte[] value) => data.Write(value, 0, value.Length);
            public void UShort(ushort value) => Bytes(BitConverter.GetBytes(value));
            public void Int(int value) => Bytes(BitConverter.GetBytes(value));

            public void BVarChar(string value)
            {
                Byte((byte)value.Length);
                Bytes(Encoding.Unicode.GetBytes(value));
            }

            /// <summary>An ENVCHANGE of the type from the old value to the new one (lengths in characters for text).</summary>
            public void EnvChange(byte type, byte[] newValue, byte[] oldValue, bool text)
            {
                Byte(0xE3);
                UShort((ushort)(3 + newValue.Length + oldValue.Length));
                Byte(type);
                Byte((byte)(text ? newValue.Length / 2 : newValue.Length));
                Bytes(newValue);
                Byte((byte)(text ? oldValue.Length / 2 : oldValue.Length));
                Bytes(oldValue);
            }

            /// <summary>COLMETADATA and a ROW for each row: whole numbers as bigint, other numbers as float, bytes as
            /// varbinary(max) and everything else as nvarchar(max).</summary>
            public void ResultSet(StatementResult result)
            {
                // A DateTime or Guid value travels as its invariant-culture text, a bool as a
                // bigint 0 or 1, and a column with no non-null value as nvarchar(max), while SQL
                // Server sends each column's declared type.
                var kinds = result.Columns.Select((_, i) => result.Rows.Select(r => r[i]).FirstOrDefault(v => v != null && v != DBNull.Value))
                    .Select(v => v is long || v is int || v is short || v is byte || v is bool ? 'i' : v is double || v is float || v is decimal ? 'f' : v is byte[] ? 'b' : 's').ToList();
                Byte(0x81);
                UShort((ushort)result.Columns.Count);
                for (int i = 0; i < kinds.Count; i++)
                {
                    Int(0);
                    UShort(0x0001);
                    switch (kinds[i])
                    {
                        case 'i': Byte(0x26); Byte(8); break;
                        case 'f': Byte(0x6D); Byte(8); break;
                        case 'b': Byte(0xA5); UShort(0xFFFF); break;
                        default: Byte(0xE7); UShort(0xFFFF); Bytes(Collation); break;
                    }
                    BVarChar(result.Columns[i]);
                }
                foreach (var row in result.Rows)
                {
                    Byte(0xD1);
                    for (int i = 0; i < kinds.Count; i++)
                    {
                        object value = row[i] == null ? DBNull.Value : row[i];
                        if (kinds[i] == 'i' || kinds[i] == 'f')
                        {
                            if (value == DBNull.Value) { Byte(0); continue; }
                            Byte(8);
                            Bytes(kinds[i] == 'i' ? BitConverter.GetBytes(Convert.ToInt64(value)) : BitConverter.GetBytes(Convert.ToDouble(value)));
                            continue;
                        }
                        if (value == DBNull.Value) { Bytes(BitConverter.GetBytes(ulong.MaxValue)); continue; }
                        var bytes = value as byte[] ?? Encoding.Unicode.GetBytes(Convert.ToString(value, System.Globalization.CultureInfo.InvariantCulture));
                        Bytes(BitConverter.GetBytes((ulong)bytes.Length));
                        if (bytes.Length > 0) { Int(bytes.Length); Bytes(bytes); }
                        Int(0);
                    }
                }
            }
        }
    }
}
