// Stands in for SQL Server: the TDS 7.4 side (MS-TDS) of the stand-in. It answers PRELOGIN
// without encryption, accepts any SQL login, reads SQL batches, RPCs (sp_executesql, sp_prepare and
// sp_execute, named procedures), transaction manager requests and attentions, and answers with the tokens
// System.Data.SqlClient reads. The statements themselves go to SqlRunner.
using System;
using System.Collections.Generic;
using System.Data.SqlTypes;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net.Sockets;
using System.Text;
using System.Threading;

namespace SqlServerStandIn
{
    class TdsSession
    {
        static int lastSpid = 50;
        static readonly byte[] Collation = { 0x09, 0x04, 0xD0, 0x00, 0x34 }; // SQL_Latin1_General_CP1_CI_AS
        readonly TcpClient client;
        readonly NetworkStream net;
        readonly int spid = Interlocked.Increment(ref lastSpid);
        readonly byte[] txDescriptor = BitConverter.GetBytes(1L);
        int packetSize = 4096;
        SqlRunner runner;
        readonly Dictionary<int, string> prepared = new Dictionary<int, string>();
        int lastHandle;

        public TdsSession(TcpClient client) { this.client = client; net = client.GetStream(); }

        public void Run()
        {
            try
            {
                byte type, status;
                byte[] msg;
                while ((msg = ReadMessage(out type, out status)) != null)
                {
                    var w = new TdsWriter();
                    if ((status & 0x08) != 0 && runner != null)
                    {
                        runner.Reset();
                        w.EnvChange(18, TdsWriter.BVarByte(new byte[0]), TdsWriter.BVarByte(new byte[0]));
                    }
                    try
                    {
                        switch (type)
                        {
                            case 0x12: PreLogin(w); break;
                            case 0x10: Login(msg, w); break;
                            case 0x01: Batch(msg, w); break;
                            case 0x03: Rpc(msg, w); break;
                            case 0x0E: TransactionRequest(msg, w); break;
                            // Messages are handled one at a time, so by the time an attention is
                            // read the batch before it has already run and been answered, and it
                            // only gets a DONE with the attention bit. SQL Server stops the
                            // running batch and then sends that DONE.
                            case 0x06: w.Done(0xFD, 0x20, 0, 0); break;
                            default: throw new NotSupportedException("TDS message type " + type);
                        }
                    }
                    catch (Exception e) when (!(e is IOException))
                    {
                        Log.Write(spid, "-> error: " + e.Message);
                        w = new TdsWriter();
                        // Every failure here becomes error 50000 at severity 16 carrying the
                        // exception text, whereas SQL Server sends the specific number and
                        // severity of each error.
                        w.Error(50000, 16, e.Message);
                        w.Done(0xFD, 0x02, 0, 0);
                    }
                    Send(w.ToArray());
                }
            }
            catch (IOException) { }
            finally
            {
                if (runner != null) runner.Dispose();
                client.Close();
                Log.Write(spid, "disconnected");
            }
        }

        byte[] ReadMessage(out byte type, out byte status)
        {
            var body = new MemoryStream();
            type = status = 0;
            var header = new byte[8];
            for (bool first = true; ; first = false)
            {
                if (!ReadFully(header, 8)) return null;
                if (first) { type = header[0]; status = header[1]; }
                var data = new byte[((header[2] << 8) | header[3]) - 8];
                if (!ReadFully(data, data.Length)) return null;
                body.Write(data, 0, data.Length);
                if ((header[1] & 0x01) != 0) return body.ToArray();
            }
        }

        bool ReadFully(byte[] buffer, int count)
        {
            for (int read = 0, n; read < count; read += n)
                if ((n = net.Read(buffer, read, count - read)) == 0) return false;
            return true;
        }

        void Send(byte[] payload)
        {
            int chunk = packetSize - 8, id = 1;
            for (int offset = 0; offset < payload.Length || offset == 0; offset += chunk)
            {
                int len = Math.Min(chunk, payload.Length - offset);
                bool last = offset + len >= payload.Length;
                var header = new byte[] { 0x04, (byte)(last ? 1 : 0), (byte)((len + 8) >> 8), (byte)(len + 8), (byte)(spid >> 8), (byte)spid, (byte)id++, 0 };
                net.Write(header, 0, 8);
                net.Write(payload, offset, len);
                if (last) break;
            }
        }

        void PreLogin(TdsWriter w)
        {
            // VERSION, ENCRYPTION (ENCRYPT_NOT_SUP), INSTOPT, THREADID, MARS, then their data.
            byte[][] options = { new byte[] { 11, 0, 0x0B, 0xB8, 0, 0 }, new byte[] { 2 }, new byte[] { 0 }, new byte[0], new byte[] { 0 } };
            int offset = options.Length * 5 + 1;
            for (int i = 0; i < options.Length; i++)
            {
                w.Byte((byte)i); w.Byte((byte)(offset >> 8)); w.Byte((byte)offset);
                w.Byte(0); w.Byte((byte)options[i].Length);
                offset += options[i].Length;
            }
            w.Byte(0xFF);
            foreach (var o in options) w.Bytes(o);
        }

        void Login(byte[] m, TdsWriter w)
        {
            Func<int, string> field = at => Encoding.Unicode.GetString(m, BitConverter.ToUInt16(m, at), BitConverter.ToUInt16(m, at + 2) * 2);
            int requested = BitConverter.ToInt32(m, 8);
            string user = field(40), database = field(68);
            if (database.Length == 0) database = "master";
            Log.Write(spid, string.Format("login user={0} database={1} app={2}", user, database, field(48)));
            if ((m[25] & 0x80) != 0)
            {
                // Integrated Security (SSPI) cannot be had here: the shipped settings use a SQL login.
                w.Error(18452, 14, "Login failed. The stand-in accepts SQL logins only (User ID/Password), not Integrated Security.");
                w.Done(0xFD, 0x02, 0, 0);
                return;
            }
            // No password is checked before the session starts, whereas SQL Server verifies a SQL
            // login's password and answers a wrong one with error 18456.
            runner = new SqlRunner(spid);
            w.EnvChange(1, TdsWriter.BVarChar(database), TdsWriter.BVarChar("master"));
            w.EnvChange(7, TdsWriter.BVarByte(Collation), TdsWriter.BVarByte(new byte[0]));
            w.EnvChange(2, TdsWriter.BVarChar("us_english"), TdsWriter.BVarChar(""));
            w.LoginAck();
            if (requested >= 512 && requested <= 32767) packetSize = requested;
            w.EnvChange(4, TdsWriter.BVarChar(packetSize.ToString()), TdsWriter.BVarChar("4096"));
            w.Done(0xFD, 0, 0, 0);
        }

        static int SkipAllHeaders(byte[] m) { return BitConverter.ToInt32(m, 0); }

        void Batch(byte[] m, TdsWriter w)
        {
            int p = SkipAllHeaders(m);
            string sql = Encoding.Unicode.GetString(m, p, m.Length - p);
            Log.Write(spid, "batch: " + sql.Trim());
            WriteResults(w, runner.Run(sql, null), 0xFD);
            w.Done(0xFD, 0, 0, 0);
        }

        class Param { public string Name; public bool Output; public TdsType Type; public object Value; }

        void Rpc(byte[] m, TdsWriter w)
        {
            int p = SkipAllHeaders(m);
            while (p < m.Length)
            {
                string name;
                int nameLen = BitConverter.ToUInt16(m, p); p += 2;
                if (nameLen == 0xFFFF) { name = "procid " + BitConverter.ToUInt16(m, p); p += 2; }
                else { name = Encoding.Unicode.GetString(m, p, nameLen * 2); p += nameLen * 2; }
                p += 2; // option flags
                var args = new List<Param>();
                while (p < m.Length && m[p] != 0xFF && m[p] != 0x80)
                {
                    var a = new Param();
                    int len = m[p++];
                    a.Name = Encoding.Unicode.GetString(m, p, len * 2); p += len * 2;
                    a.Output = (m[p++] & 0x01) != 0;
                    a.Type = TdsType.Read(m, ref p);
                    a.Value = a.Type.ReadValue(m, ref p);
                    args.Add(a);
                }
                if (p < m.Length) p++; // batch separator
                RunRpc(name, args, w);
            }
            w.Done(0xFE, 0, 0, 0);
        }

        void RunRpc(string name, List<Param> args, TdsWriter w)
        {
            bool executeSql = name == "procid 10" || name.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase);
            if (name == "procid 11" || name == "procid 15") { Prepare(name, args, w); return; }
            bool execute = name == "procid 12" || name.Equals("sp_execute", StringComparison.OrdinalIgnoreCase); // sp_execute of a statement that sp_prepare keeps
            var values = args.Skip(executeSql ? 2 : execute ? 1 : 0).ToList();
            var vars = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);
            for (int i = 0; i < values.Count; i++) vars[values[i].Name.Length > 0 ? values[i].Name.TrimStart('@') : "p" + (i + 1)] = values[i].Value;
            string parameters = string.Join(", ", values.Select(a => a.Name + "=" + SqlRunner.Show(a.Value) + (a.Output ? " output" : "")));
            List<Result> results;
            if (executeSql || execute)
            {
                string sql = execute ? prepared[Convert.ToInt32(args[0].Value)] : Convert.ToString(args[0].Value);
                Log.Write(spid, (execute ? "rpc sp_execute: " : "rpc sp_executesql: ") + sql.Trim());
                if (parameters.Length > 0) Log.Write(spid, "  params: " + parameters);
                results = runner.Run(sql, vars);
            }
            else
            {
                Log.Write(spid, "rpc " + name + " " + parameters);
                results = runner.RunProcedure(name, vars);
            }
            WriteResults(w, results, 0xFF);
            // The return status is always 0 here, whereas SQL Server returns the value given by
            // the procedure's RETURN statement.
            w.Byte(0x79); w.Int(0); // RETURNSTATUS
            for (int i = 0; i < args.Count; i++)
            {
                var a = args[i];
                if (!a.Output) continue;
                object value;
                vars.TryGetValue(a.Name.TrimStart('@'), out value);
                Log.Write(spid, "  output " + a.Name + " = " + SqlRunner.Show(value));
                w.Byte(0xAC); w.UShort(i); w.Bytes(TdsWriter.BVarChar(a.Name)); w.Byte(0x01); w.Int(0); w.UShort(0);
                a.Type.WriteInfo(w);
                a.Type.WriteValue(w, value);
            }
        }

        /// <summary>sp_prepare (ODBC drivers such as FreeTDS prepare a statement to describe its columns) keeps the statement under
        /// a handle for sp_execute; sp_unprepare drops it.</summary>
        void Prepare(string name, List<Param> args, TdsWriter w)
        {
            Log.Write(spid, (name == "procid 11" ? "rpc sp_prepare: " + args[2].Value : "rpc sp_unprepare " + args[0].Value));
            if (name == "procid 15") { prepared.Remove(Convert.ToInt32(args[0].Value)); w.Byte(0x79); w.Int(0); return; }
            prepared[++lastHandle] = Convert.ToString(args[2].Value);
            w.Byte(0x79); w.Int(0); // RETURNSTATUS, then the handle
            w.Byte(0xAC); w.UShort(0); w.Bytes(TdsWriter.BVarChar(args[0].Name)); w.Byte(0x01); w.Int(0); w.UShort(0);
            args[0].Type.WriteInfo(w);
            args[0].Type.WriteValue(w, lastHandle);
        }

        void TransactionRequest(byte[] m, TdsWriter w)
        {
            int request = BitConverter.ToUInt16(m, SkipAllHeaders(m));
            Log.Write(spid, "transaction request " + (request == 5 ? "begin" : request == 7 ? "commit" : request == 8 ? "rollback" : request.ToString()));
            if (request == 5) { runner.Begin(); w.EnvChange(8, TdsWriter.BVarByte(txDescriptor), TdsWriter.BVarByte(new byte[0])); }
            else if (request == 7) { runner.Commit(true); w.EnvChange(9, TdsWriter.BVarByte(new byte[0]), TdsWriter.BVarByte(txDescriptor)); }
            else if (request == 8) { runner.Rollback(); w.EnvChange(10, TdsWriter.BVarByte(new byte[0]), TdsWriter.BVarByte(txDescriptor)); }
            // Requests other than begin, commit and rollback, such as save (9), are only logged
            // and answered with a DONE here, whereas SQL Server sets a savepoint for a save
            // request.
            w.Done(0xFD, 0, 0, 0);
        }

        static void WriteResults(TdsWriter w, List<Result> results, byte doneToken)
        {
            foreach (var r in results)
            {
                if (r.Error != null)
                {
                    w.Error(r.ErrorNumber, 16, r.Error);
                    w.Done(doneToken, 0x03, r.CurCmd, 0);
                    continue;
                }
                if (r.Names != null)
                {
                    var types = r.Names.Select((n, i) => TdsType.ForColumn(r.Types[i], r.Rows.Select(row => row[i]))).ToList();
                    w.Byte(0x81); w.UShort(r.Names.Count);
                    for (int i = 0; i < types.Count; i++)
                    {
                        // Every column is sent with user type 0 and flagged nullable, whatever the
                        // SQLite schema says, whereas SQL Server reports each column's actual
                        // nullability and other flags.
                        w.Int(0); w.UShort(0x0001); // user type, flags: nullable
                        types[i].WriteInfo(w);
                        w.Bytes(TdsWriter.BVarChar(r.Names[i]));
                    }
                    foreach (var row in r.Rows)
                    {
                        w.Byte(0xD1);
                        for (int i = 0; i < types.Count; i++) types[i].WriteValue(w, row[i]);
                    }
                }
                w.Done(doneToken, r.Count >= 0 ? 0x11 : 0x01, r.CurCmd, Math.Max(r.Count, 0));
            }
        }
    }

    /// <summary>Builds a TDS token stream.</summary>
    class TdsWriter
    {
        readonly MemoryStream s = new MemoryStream();
        public void Byte(byte b) { s.WriteByte(b); }
        public void Bytes(byte[] b) { s.Write(b, 0, b.Length); }
        public void UShort(int v) { Bytes(BitConverter.GetBytes((ushort)v)); }
        public void Int(int v) { Bytes(BitConverter.GetBytes(v)); }
        public byte[] ToArray() { return s.ToArray(); }

        public static byte[] BVarChar(string v) { return new[] { (byte)v.Length }.Concat(Encoding.Unicode.GetBytes(v)).ToArray(); }
        public static byte[] BVarByte(byte[] v) { return new[] { (byte)v.Length }.Concat(v).ToArray(); }

        public void EnvChange(byte type, byte[] newValue, byte[] oldValue)
        {
            Byte(0xE3); UShort(1 + newValue.Length + oldValue.Length); Byte(type); Bytes(newValue); Bytes(oldValue);
        }

        public void LoginAck()
        {
            var name = BVarChar("Microsoft SQL Server");
            Byte(0xAD); UShort(1 + 4 + name.Length + 4);
            Byte(1); Bytes(new byte[] { 0x74, 0, 0, 4 }); Bytes(name); Bytes(new byte[] { 11, 0, 0x0B, 0xB8 });
        }

        public void Done(byte token, int status, int curCmd, long count)
        {
            Byte(token); UShort(status); UShort(curCmd); Bytes(BitConverter.GetBytes(count));
        }

        public void Error(int number, byte severity, string message)
        {
            var text = Encoding.Unicode.GetBytes(message);
            var server = BVarChar("127.0.0.1");
            Byte(0xAA); UShort(4 + 1 + 1 + 2 + text.Length + server.Length + 1 + 4);
            Int(number); Byte(1); Byte(severity); UShort(message.Length); Bytes(text); Bytes(server); Byte(0); Int(1);
        }
    }

    /// <summary>A TDS TYPE_INFO with the reading and writing of its values.</summary>
    class TdsType
    {
        public byte Code, Prec, Scale;
        public int Len;
        public bool Fixed;
        byte[] collation;
        static readonly Encoding Latin1 = Encoding.GetEncoding(1252);
        static readonly DateTime Day0 = new DateTime(1, 1, 1), Day1900 = new DateTime(1900, 1, 1);

        bool Plp { get { return Code == 0xF1 || Len == 0xFFFF && (Code == 0xA5 || Code == 0xA7 || Code == 0xE7); } }
        bool UShortLen { get { return Code == 0xA5 || Code == 0xA7 || Code == 0xAD || Code == 0xAF || Code == 0xE7 || Code == 0xEF; } }
        bool LongLen { get { return Code == 0x22 || Code == 0x23 || Code == 0x63; } }

        static TdsType T(byte code, int len, byte prec = 0, byte scale = 0) { return new TdsType { Code = code, Len = len, Prec = prec, Scale = scale }; }

        public static TdsType Read(byte[] b, ref int p)
        {
            var t = new TdsType { Code = b[p++] };
            switch (t.Code)
            {
                case 0x1F: case 0x30: case 0x32: case 0x34: case 0x38: case 0x7F: case 0x3A: case 0x3B: case 0x3C: case 0x3D: case 0x3E: case 0x7A:
                    t.Fixed = true;
                    t.Len = t.Code == 0x1F ? 0 : t.Code == 0x30 || t.Code == 0x32 ? 1 : t.Code == 0x34 ? 2 : t.Code == 0x7F || t.Code == 0x3C || t.Code == 0x3D || t.Code == 0x3E ? 8 : 4;
                    break;
                case 0x24: case 0x26: case 0x68: case 0x6D: case 0x6E: case 0x6F: t.Len = b[p++]; break;
                case 0x37: case 0x3F: case 0x6A: case 0x6C: t.Len = b[p++]; t.Prec = b[p++]; t.Scale = b[p++]; break;
                case 0x28: break;
                case 0x29: case 0x2A: case 0x2B: t.Scale = b[p++]; break;
                case 0xA5: case 0xAD: t.Len = BitConverter.ToUInt16(b, p); p += 2; break;
                case 0xA7: case 0xAF: case 0xE7: case 0xEF: t.Len = BitConverter.ToUInt16(b, p); p += 2; t.collation = b.Skip(p).Take(5).ToArray(); p += 5; break;
                case 0x22: t.Len = BitConverter.ToInt32(b, p); p += 4; break;
                case 0x23: case 0x63: t.Len = BitConverter.ToInt32(b, p); p += 4; t.collation = b.Skip(p).Take(5).ToArray(); p += 5; break;
                case 0xF1:
                    if (b[p++] == 1) { p += 1 + b[p] * 2; p += 1 + b[p] * 2; p += 2 + BitConverter.ToUInt16(b, p) * 2; }
                    break;
                default: throw new NotSupportedException("TDS parameter type 0x" + t.Code.ToString("X2"));
            }
            return t;
        }

        public object ReadValue(byte[] b, ref int p)
        {
            int len;
            if (Fixed) len = Len;
            else if (Plp)
            {
                ulong total = BitConverter.ToUInt64(b, p); p += 8;
                if (total == ulong.MaxValue) return DBNull.Value;
                var data = new MemoryStream();
                for (int chunk; (chunk = BitConverter.ToInt32(b, p)) != 0; p += chunk) { p += 4; data.Write(b, p, chunk); }
                p += 4;
                return Decode(data.ToArray(), 0, (int)data.Length);
            }
            else if (UShortLen) { len = BitConverter.ToUInt16(b, p); p += 2; if (len == 0xFFFF) return DBNull.Value; }
            else if (LongLen) { len = BitConverter.ToInt32(b, p); p += 4; if (len == -1) return DBNull.Value; }
            else { len = b[p++]; if (len == 0) return DBNull.Value; }
            var value = Decode(b, p, len);
            p += len;
            return value;
        }

        object Decode(byte[] b, int p, int len)
        {
            switch (Code)
            {
                case 0x1F: return DBNull.Value;
                case 0x30: case 0x34: case 0x38: case 0x7F: case 0x26:
                    return len == 1 ? b[p] : len == 2 ? BitConverter.ToInt16(b, p) : len == 4 ? BitConverter.ToInt32(b, p) : BitConverter.ToInt64(b, p);
                case 0x32: case 0x68: return b[p] != 0;
                case 0x3B: case 0x3E: case 0x6D: return len == 4 ? BitConverter.ToSingle(b, p) : BitConverter.ToDouble(b, p);
                case 0x3C: case 0x7A: case 0x6E:
                    return (len == 4 ? BitConverter.ToInt32(b, p) : ((long)BitConverter.ToInt32(b, p) << 32) | BitConverter.ToUInt32(b, p + 4)) / 10000m;
                case 0x3A: case 0x3D: case 0x6F:
                    return len == 4 ? Day1900.AddDays(BitConverter.ToUInt16(b, p)).AddMinutes(BitConverter.ToUInt16(b, p + 2))
                                    : new SqlDateTime(BitConverter.ToInt32(b, p), BitConverter.ToInt32(b, p + 4)).Value;
                case 0x37: case 0x3F: case 0x6A: case 0x6C:
                    var data = new int[4];
                    Buffer.BlockCopy(b, p + 1, data, 0, len - 1);
                    return new SqlDecimal(Prec, Scale, b[p] == 1, data).Value;
                case 0x28: return Day0.AddDays(b[p] | b[p + 1] << 8 | b[p + 2] << 16);
                case 0x29: case 0x2A: case 0x2B:
                    int timeLen = Scale <= 2 ? 3 : Scale <= 4 ? 4 : 5;
                    long units = 0;
                    for (int i = timeLen - 1; i >= 0; i--) units = units << 8 | b[p + i];
                    var time = TimeSpan.FromTicks(units * (long)Math.Pow(10, 7 - Scale));
                    if (Code == 0x29) return time.ToString();
                    return Day0.AddDays(b[p + timeLen] | b[p + timeLen + 1] << 8 | b[p + timeLen + 2] << 16) + time;
                case 0x24: return new Guid(b.Skip(p).Take(16).ToArray());
                case 0xA7: case 0xAF: case 0x23: return Latin1.GetString(b, p, len);
                case 0xE7: case 0xEF: case 0x63: case 0xF1: return Encoding.Unicode.GetString(b, p, len).TrimStart('\uFEFF');
                default: return b.Skip(p).Take(len).ToArray();
            }
        }

        /// <summary>The column type for a SQLite result column: from its declared type, else from its values.</summary>
        public static TdsType ForColumn(string declared, IEnumerable<object> column)
        {
            string t = (declared ?? "").Trim().Split('(', ' ').First().ToLowerInvariant();
            switch (t)
            {
                case "bigint": case "integer": return T(0x26, 8);
                case "int": return T(0x26, 4);
                case "smallint": return T(0x26, 2);
                case "tinyint": return T(0x26, 1);
                case "bit": return T(0x68, 1);
                case "float": case "double": return T(0x6D, 8);
                case "real": return T(0x6D, 4);
                case "money": case "smallmoney": return T(0x6E, 8);
                case "decimal": case "numeric":
                    var size = System.Text.RegularExpressions.Regex.Match(declared, @"\(\s*(\d+)\s*(?:,\s*(\d+))?");
                    // Decimal columns always declare 17 bytes here, whatever the precision,
                    // whereas SQL Server sizes the length to the precision: 5, 9, 13 or 17 bytes.
                    return T(0x6A, 17, (byte)(size.Success ? int.Parse(size.Groups[1].Value) : 18), (byte)(size.Groups[2].Success ? int.Parse(size.Groups[2].Value) : 0));
                // date, smalldatetime and datetime2 columns all go out as 8-byte datetime, so
                // clients see them as datetime. SQL Server sends DATE, DATETIME2 and 4-byte
                // smalldatetime types instead.
                case "datetime": case "smalldatetime": case "date": case "datetime2": return T(0x6F, 8);
                case "uniqueidentifier": return T(0x24, 16);
                case "xml": return T(0xF1, 0);
                // timestamp and rowversion columns go out as varbinary(max), whereas SQL Server
                // sends them as binary(8).
                case "varbinary": case "binary": case "image": case "blob": case "timestamp": case "rowversion": return T(0xA5, 0xFFFF);
                case "": break;
                // Any other declared type, such as varchar(50) or char(10), goes out as
                // nvarchar(max), whereas SQL Server keeps the declared type and length.
                default: return Text();
            }
            var values = column.Where(v => v != null && !(v is DBNull)).ToList();
            if (values.Count == 0 || values.All(v => v is long || v is int))
                return T(0x26, values.All(v => Convert.ToInt64(v) >= int.MinValue && Convert.ToInt64(v) <= int.MaxValue) ? 4 : 8);
            if (values.All(v => v is long || v is int || v is double || v is decimal)) return T(0x6D, 8);
            if (values.All(v => v is byte[])) return T(0xA5, 0xFFFF);
            if (values.All(v => v is DateTime || v is string && SqlRunner.LooksLikeDate((string)v))) return T(0x6F, 8);
            return Text();
        }

        static TdsType Text() { return new TdsType { Code = 0xE7, Len = 0xFFFF, collation = new byte[] { 0x09, 0x04, 0xD0, 0x00, 0x34 } }; }

        public void WriteInfo(TdsWriter w)
        {
            w.Byte(Code);
            if (Fixed || Code == 0x28) return;
            if (Code == 0x37 || Code == 0x3F || Code == 0x6A || Code == 0x6C) { w.Byte((byte)Len); w.Byte(Prec); w.Byte(Scale); }
            else if (Code == 0x29 || Code == 0x2A || Code == 0x2B) w.Byte(Scale);
            else if (Code == 0xF1) w.Byte(0);
            else if (UShortLen) { w.UShort(Len); if (collation != null) w.Bytes(collation); }
            else if (LongLen) { w.Int(Len); if (collation != null) w.Bytes(collation); }
            else w.Byte((byte)Len);
        }

        public void WriteValue(TdsWriter w, object v)
        {
            byte[] data = null;
            if (v != null && !(v is DBNull))
            {
                try { data = Encode(v); }
                catch (Exception) { data = null; } // a value SQLite holds that the column type cannot carry goes as NULL
            }
            if (Plp)
            {
                if (data == null) { w.Bytes(BitConverter.GetBytes(ulong.MaxValue)); return; }
                w.Bytes(BitConverter.GetBytes((ulong)data.Length));
                if (data.Length > 0) { w.Int(data.Length); w.Bytes(data); }
                w.Int(0);
            }
            else if (UShortLen) { w.UShort(data == null ? 0xFFFF : data.Length); if (data != null) w.Bytes(data); }
            else if (LongLen) { w.Int(data == null ? -1 : data.Length); if (data != null) w.Bytes(data); }
            else if (Fixed) w.Bytes(data ?? new byte[Len]);
            else { w.Byte((byte)(data == null ? 0 : data.Length)); if (data != null) w.Bytes(data); }
        }

        byte[] Encode(object v)
        {
            var c = CultureInfo.InvariantCulture;
            switch (Code)
            {
                case 0x30: case 0x34: case 0x38: case 0x7F: case 0x26:
                    long n = v is string ? (long)double.Parse((string)v, c) : Convert.ToInt64(v is double ? Math.Truncate((double)v) : v, c);
                    return Len == 1 ? new[] { (byte)n } : Len == 2 ? BitConverter.GetBytes((short)n) : Len == 4 ? BitConverter.GetBytes((int)n) : BitConverter.GetBytes(n);
                case 0x32: case 0x68: return new[] { (byte)(v is string ? (((string)v).ToLowerInvariant() == "true" || ((string)v) == "1" ? 1 : 0) : Convert.ToDouble(v, c) != 0 ? 1 : 0) };
                case 0x3B: case 0x3E: case 0x6D:
                    double d = Convert.ToDouble(v, c);
                    return Len == 4 ? BitConverter.GetBytes((float)d) : BitConverter.GetBytes(d);
                case 0x3C: case 0x7A: case 0x6E:
                    long money = (long)Math.Round(Convert.ToDecimal(v, c) * 10000m);
                    return Len == 4 ? BitConverter.GetBytes((int)money) : BitConverter.GetBytes((int)(money >> 32)).Concat(BitConverter.GetBytes((uint)money)).ToArray();
                case 0x37: case 0x3F: case 0x6A: case 0x6C:
                    var dec = SqlDecimal.ConvertToPrecScale(new SqlDecimal(Math.Round(Convert.ToDecimal(v, c), Scale)), Prec, Scale);
                    var bytes = new byte[16];
                    Buffer.BlockCopy(dec.Data, 0, bytes, 0, 16);
                    return new[] { (byte)(dec.IsPositive ? 1 : 0) }.Concat(bytes.Take(Len - 1)).ToArray();
                case 0x3A: case 0x3D: case 0x6F:
                    var date = SqlRunner.ToDate(v).Value;
                    if (Len == 4) return BitConverter.GetBytes((ushort)(date - Day1900).Days).Concat(BitConverter.GetBytes((ushort)date.TimeOfDay.TotalMinutes)).ToArray();
                    var sd = new SqlDateTime(date);
                    return BitConverter.GetBytes(sd.DayTicks).Concat(BitConverter.GetBytes(sd.TimeTicks)).ToArray();
                case 0x28: case 0x2A:
                    var dt = SqlRunner.ToDate(v).Value;
                    int days = (dt.Date - Day0).Days;
                    var dayBytes = new[] { (byte)days, (byte)(days >> 8), (byte)(days >> 16) };
                    if (Code == 0x28) return dayBytes;
                    long units = dt.TimeOfDay.Ticks / (long)Math.Pow(10, 7 - Scale);
                    return BitConverter.GetBytes(units).Take(Scale <= 2 ? 3 : Scale <= 4 ? 4 : 5).Concat(dayBytes).ToArray();
                case 0x24: return (v is Guid ? (Guid)v : v is byte[] ? new Guid((byte[])v) : Guid.Parse(v.ToString())).ToByteArray();
                case 0xA7: case 0xAF: return Latin1.GetBytes(SqlRunner.ToText(v));
                case 0xE7: case 0xEF: case 0xF1: return Encoding.Unicode.GetBytes(SqlRunner.ToText(v));
                case 0xA5: case 0xAD: return v as byte[] ?? Encoding.UTF8.GetBytes(SqlRunner.ToText(v));
                default: throw new NotSupportedException("TDS type 0x" + Code.ToString("X2"));
            }
        }
    }
}
