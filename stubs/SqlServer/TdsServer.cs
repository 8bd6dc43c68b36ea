// Stand-in for Microsoft SQL Server, which cannot be had here. A small TDS 7.4 server that Mono's
// System.Data.SqlClient opens as it would SQL Server: PRELOGIN answered without encryption, LOGIN7
// (any user and password), then SQL batches and RPC sp_executesql with parameters. Results carry the
// column types of the schema (int, bigint, bit, datetime, uniqueidentifier, float, nvarchar(n)), row
// counts in DONE, and failures as ERROR tokens, so SqlClient throws SqlException. The data live in a
// SQLite file through System.Data.SQLite; a new file gets the tables of Schema.sql (beside this
// program). Only the T-SQL forms the project sends are translated: TOP, SCOPE_IDENTITY(), YEAR/MONTH/
// DAY, IDENTITY keys, SET FMTONLY (FillSchema), the log trim batch of VerDimSQLTable, and BACKUP/RESTORE
// DATABASE ... TO/FROM DISK = @path (the SQLite file copied by SQLite's online backup, STATS messages).
// Start by hand: mono SqlServer.exe <port> <database file>   (listens on 127.0.0.1 only)
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SQLite;
using System.Globalization;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Text.RegularExpressions;
using System.Threading;

namespace SqlServer
{
    /// <summary>
    /// Accepts TDS connections on a loopback port, serves each on its own thread, and turns the
    /// T-SQL it receives into SQLite statements run against one shared connection. Serve reads a
    /// whole message with ReadMessage, dispatches it by message type, collects the reply in a
    /// Tokens buffer, and Send splits that buffer into packets of the size Login negotiated. SQL
    /// batches and sp_executesql calls both go through Run, which splits the text with Translate
    /// and passes each statement to Statement. Statement writes COLMETADATA, ROW and DONE tokens
    /// from the SQLite reader. Session holds each connection's FMTONLY flag, packet size and packet
    /// numbering.
    /// </summary>
    public class TdsServer
    {
        const RegexOptions IC = RegexOptions.IgnoreCase | RegexOptions.Singleline;
        const ushort More = 0x1, Failed = 0x2, Count = 0x10;
        static readonly CultureInfo Inv = CultureInfo.InvariantCulture;
        static readonly DateTime Base1900 = new DateTime(1900, 1, 1);
        readonly SQLiteConnection db;
        readonly TcpListener listener;

        public static void Main(string[] args)
        {
            if (args.Length < 2) { Console.Error.WriteLine("usage: SqlServer.exe <port> <database file>"); Environment.Exit(2); }
            Start(int.Parse(args[0]), args[1]);
            Console.WriteLine("SQL Server stand-in on 127.0.0.1:" + args[0] + ", data in " + args[1]);
            Thread.Sleep(Timeout.Infinite);
        }

        public static TdsServer Start(int port, string file) { return new TdsServer(port, file); }

        TdsServer(int port, string file)
        {
            bool nuovo = !File.Exists(file) || new FileInfo(file).Length == 0;
            db = new SQLiteConnection("Data Source=" + file);
            db.Open();
            if (nuovo)
                foreach (var st in Translate(File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Schema.sql"))))
                    Statement(st, new Dictionary<string, object>(), new Session(), new Tokens(), 0xFD);
            listener = new TcpListener(IPAddress.Loopback, port);
            listener.Start();
            new Thread(() => { while (true) { var c = listener.AcceptTcpClient(); new Thread(() => Serve(c)) { IsBackground = true }.Start(); } }) { IsBackground = true }.Start();
        }

        class Session { public bool FmtOnly; public int PacketSize = 4096, NewPacketSize = 4096; public byte PacketId; }

        // One client connection: read a request message, answer it, until the client closes.
        void Serve(TcpClient client)
        {
            var s = new Session();
            try
            {
                using (client)
                using (var ns = client.GetStream())
                    while (true)
                    {
                        byte type, status;
                        var msg = ReadMessage(ns, out type, out status);
                        if (msg == null) return;
                        if ((status & 0x08) != 0) s.FmtOnly = false; // reset of a pooled connection
                        var t = new Tokens();
                        switch (type)
                        {
                            case 0x12: PreLogin(t); break;
                            case 0x10: Login(msg, s, t); break;
                            case 0x01: Run(Encoding.Unicode.GetString(msg, Headers(msg), msg.Length - Headers(msg)), new Dictionary<string, object>(), s, t, false); break;
                            case 0x03: Rpc(msg, s, t); break;
                            case 0x06: t.Done(0xFD, 0x20, 0, 0); break; // attention: the request has already been answered
                            default: t.Error("TDS message type " + type + " not supported"); t.Done(0xFD, Failed, 0, 0); break;
                        }
                        Send(ns, t.ToArray(), s);
                        if (type == 0x10) s.PacketSize = s.NewPacketSize;
                    }
            }
            catch (Exception e) { if (!(e is IOException || e is SocketException)) Console.Error.WriteLine(e); } // the connection is dropped
        }

        static byte[] ReadMessage(Stream ns, out byte type, out byte status)
        {
            var ms = new MemoryStream();
            type = 0; status = 0;
            var h = new byte[8];
            for (bool first = true; ; first = false)
            {
                if (!ReadFull(ns, h, 8)) return null;
                if (first) { type = h[0]; status = h[1]; }
                var data = new byte[((h[2] << 8) | h[3]) - 8];
                if (!ReadFull(ns, data, data.Length)) return null;
                ms.Write(data, 0, data.Length);
                if ((h[1] & 0x01) != 0) return ms.ToArray();
            }
        }

        static bool ReadFull(Stream ns, byte[] b, int n)
        {
            for (int got = 0, r; got < n; got += r)
                if ((r = ns.Read(b, got, n - got)) <= 0) return false;
            return true;
        }

        // Splits a tabular response (type 4) into packets of the negotiated size.
        static void Send(Stream ns, byte[] payload, Session s)
        {
            int chunk = s.PacketSize - 8, off = 0;
            do
            {
                int n = Math.Min(chunk, payload.Length - off);
                bool last = off + n >= payload.Length;
                var p = new byte[n + 8];
                p[0] = 0x04; p[1] = (byte)(last ? 1 : 0); p[2] = (byte)((n + 8) >> 8); p[3] = (byte)(n + 8); p[6] = ++s.PacketId;
                Buffer.BlockCopy(payload, off, p, 8, n);
                ns.Write(p, 0, p.Length);
                off += n;
            } while (off < payload.Length);
        }

        static void PreLogin(Tokens t)
        {
            // Options: VERSION (6 bytes), ENCRYPTION (1: ENCRYPT_NOT_SUP), INSTOPT (1), MARS (1), terminator.
            byte[][] data = { new byte[] { 11, 0, 0x0C, 0x38, 0, 0 }, new byte[] { 2 }, new byte[] { 0 }, new byte[] { 0 } };
            byte[] ids = { 0, 1, 2, 4 };
            int off = ids.Length * 5 + 1;
            for (int i = 0; i < ids.Length; i++) { t.B(ids[i]); t.B((byte)(off >> 8)); t.B((byte)off); t.B(0); t.B((byte)data[i].Length); off += data[i].Length; }
            t.B(0xFF);
            foreach (var d in data) t.Bytes(d);
        }

        static void Login(byte[] m, Session s, Tokens t)
        {
            // SQL Server checks the login name and password and rejects a database that does not
            // exist. This stub reads no credentials and accepts any database name, so every LOGIN7
            // succeeds.
            int size = BitConverter.ToInt32(m, 8);
            s.NewPacketSize = size < 512 || size > 32767 ? 4096 : size;
            int ib = BitConverter.ToUInt16(m, 68), cch = BitConverter.ToUInt16(m, 70);
            string database = cch > 0 ? Encoding.Unicode.GetString(m, ib, cch * 2) : "master";
            t.EnvChange(1, Tokens.BVarChar(database), Tokens.BVarChar("master"));
            t.EnvChange(7, new byte[] { 5, 0x09, 0x04, 0xD0, 0x00, 0x34 }, new byte[] { 0 }); // collation SQL_Latin1_General_CP1_CI_AS
            var ack = new Tokens();
            ack.B(1); ack.Bytes(new byte[] { 0x74, 0, 0, 0x04 }); ack.Bytes(Tokens.BVarChar("Microsoft SQL Server")); ack.Bytes(new byte[] { 11, 0, 0x0C, 0x38 });
            t.B(0xAD); t.U16(ack.Length); t.Bytes(ack.ToArray());
            t.EnvChange(4, Tokens.BVarChar(s.NewPacketSize.ToString(Inv)), Tokens.BVarChar("4096"));
            t.Done(0xFD, 0, 0, 0);
        }

        // Skips ALL_HEADERS (TDS 7.2+): its first DWORD is its own total length.
        static int Headers(byte[] m) { return m.Length >= 4 ? BitConverter.ToInt32(m, 0) : 0; }

        // RPC: only sp_executesql (ProcID 10), as SqlClient sends a text command with parameters.
        void Rpc(byte[] m, Session s, Tokens t)
        {
            int p = Headers(m);
            int nameLen = BitConverter.ToUInt16(m, p); p += 2;
            string proc = "sp_executesql";
            if (nameLen == 0xFFFF) { if (BitConverter.ToUInt16(m, p) != 10) proc = "ProcID " + BitConverter.ToUInt16(m, p); p += 2; }
            else { proc = Encoding.Unicode.GetString(m, p, nameLen * 2); p += nameLen * 2; }
            p += 2; // option flags
            var values = new List<KeyValuePair<string, object>>();
            try
            {
                while (p < m.Length)
                {
                    string name = Encoding.Unicode.GetString(m, p + 1, m[p] * 2); p += 1 + m[p] * 2;
                    p++; // status flags
                    values.Add(new KeyValuePair<string, object>(name, ReadValue(m, ref p)));
                }
                if (!proc.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase) || values.Count == 0) throw new NotSupportedException("Could not find stored procedure '" + proc + "'.");
            }
            catch (Exception e) { t.Error(e.Message); t.Done(0xFE, Failed, 0, 0); return; }
            var pars = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);
            for (int i = 2; i < values.Count; i++) pars[values[i].Key] = values[i].Value;
            Run((string)values[0].Value, pars, s, t, true);
        }

        // A parameter value (TYPE_INFO then data) as SQLite keeps it: integers, 1/0 for bit, doubles,
        // text for strings, datetimes ("yyyy-MM-dd HH:mm:ss.fff", which orders as text) and Guids.
        static object ReadValue(byte[] m, ref int p)
        {
            byte type = m[p++];
            if (type == 0xE7 || type == 0xA7)
            {
                int max = BitConverter.ToUInt16(m, p); p += 7; // max length, collation
                var enc = type == 0xE7 ? Encoding.Unicode : Encoding.GetEncoding(1252);
                if (max != 0xFFFF)
                {
                    int n = BitConverter.ToUInt16(m, p); p += 2;
                    if (n == 0xFFFF) return DBNull.Value;
                    p += n;
                    return enc.GetString(m, p - n, n);
                }
                ulong total = BitConverter.ToUInt64(m, p); p += 8; // PLP (nvarchar(max))
                if (total == ulong.MaxValue) return DBNull.Value;
                var ms = new MemoryStream();
                for (int n; (n = BitConverter.ToInt32(m, p)) != 0; p += n) { p += 4; ms.Write(m, p, n); }
                p += 4;
                return enc.GetString(ms.ToArray());
            }
            // SQL Server accepts parameters of any type. This stub rejects every type except
            // nvarchar/varchar, intn, bit, floatn, datetimen and uniqueidentifier, and the throw
            // fails the whole RPC with an ERROR token.
            if (type != 0x26 && type != 0x68 && type != 0x6D && type != 0x6F && type != 0x24)
                throw new NotSupportedException("Parameter type 0x" + type.ToString("X2") + " not supported.");
            p++; // max length
            int len = m[p++];
            p += len;
            if (len == 0) return DBNull.Value;
            int q = p - len;
            switch (type)
            {
                case 0x26: return len == 1 ? m[q] : len == 2 ? BitConverter.ToInt16(m, q) : len == 4 ? BitConverter.ToInt32(m, q) : BitConverter.ToInt64(m, q);
                case 0x68: return m[q] != 0 ? 1L : 0L;
                case 0x6D: return len == 4 ? BitConverter.ToSingle(m, q) : BitConverter.ToDouble(m, q);
                case 0x24: var g = new byte[16]; Buffer.BlockCopy(m, q, g, 0, 16); return Text(new Guid(g));
                default:
                    var d = len == 4 ? Base1900.AddDays(BitConverter.ToUInt16(m, q)).AddMinutes(BitConverter.ToUInt16(m, q + 2))
                                     : Base1900.AddDays(BitConverter.ToInt32(m, q)).AddTicks((long)Math.Round(BitConverter.ToUInt32(m, q + 4) * 100000.0 / 3));
                    return Text(d);
            }
        }

        static string Text(object v)
        {
            if (v is Guid) return ((Guid)v).ToString("D").ToUpperInvariant();
            return ((DateTime)v).ToString("yyyy-MM-dd HH:mm:ss.fff", Inv);
        }

        // Runs a batch; the first failing statement ends it with an ERROR token, as SQL Server does.
        void Run(string sql, Dictionary<string, object> pars, Session s, Tokens t, bool rpc)
        {
            byte done = rpc ? (byte)0xFF : (byte)0xFD;
            ushort status = 0;
            // One lock on the single SQLite connection serializes statements from all connections,
            // so batches from different clients run one after another where SQL Server would run
            // them concurrently.
            lock (db)
                try { foreach (var st in Translate(sql)) Statement(st, pars, s, t, done); }
                catch (Exception e) { t.Error(e.Message); t.Done(done, More | Failed, 0, 0); status = Failed; }
            if (rpc) { t.B(0x79); t.I32(0); t.Done(0xFE, status, 0, 0); } // RETURNSTATUS, DONEPROC
            else t.EndBatch();
        }

        static readonly Regex VerDim = new Regex(@"SET @ROWSTOKEEP = (\d+);.*OVER\(ORDER BY (\w+) DESC\) rn, \* FROM (\w+)\) DELETE TOP", IC);

        // The T-SQL forms the code sends, in SQLite's words; a batch becomes a list of statements.
        static List<string> Translate(string sql)
        {
            var m = VerDim.Match(sql); // keep the newest n rows of a table (VerDimSQLTable)
            if (m.Success)
                return new List<string> { string.Format("DELETE FROM {2} WHERE rowid IN (SELECT rowid FROM {2} ORDER BY {1} DESC LIMIT -1 OFFSET {0})", m.Groups[1], m.Groups[2], m.Groups[3]) };
            sql = Regex.Replace(sql, @"\s+(?=SET\s+(FMTONLY|NO_BROWSETABLE)\s)", ";", IC); // FillSchema appends them with no ';'
            sql = Regex.Replace(sql, @"\bSCOPE_IDENTITY\(\)", "last_insert_rowid()", IC);
            sql = Regex.Replace(sql, @"\b(YEAR|MONTH|DAY)\s*\(\s*([\w.]+)\s*\)", x => string.Format("CAST(strftime('%{0}',{1}) AS INTEGER)", x.Groups[1].Value.ToUpperInvariant() == "YEAR" ? "Y" : x.Groups[1].Value.ToUpperInvariant() == "MONTH" ? "m" : "d", x.Groups[2].Value), IC);
            sql = Regex.Replace(sql, @"\bint\s+IDENTITY\s*\(\s*1\s*,\s*1\s*\)(\s+NOT\s+NULL)?\s+PRIMARY\s+KEY", "INTEGER PRIMARY KEY AUTOINCREMENT", IC);
            var list = new List<string>();
            foreach (var st in Regex.Split(sql, ";(?=(?:[^']*'[^']*')*[^']*$)"))
                if (st.Trim().Length > 0) list.Add(Limit(st));
            return list;
        }

        // SELECT [DISTINCT] TOP n / TOP (@n) ... becomes SELECT [DISTINCT] ... LIMIT n, at the end of the
        // (sub)query the TOP belongs to.
        static string Limit(string st)
        {
            var found = Regex.Matches(st, @"\bSELECT\s+(DISTINCT\s+)?TOP\s*(\(\s*@?\w+\s*\)|\d+)\s*", IC);
            for (int k = found.Count - 1; k >= 0; k--)
            {
                var x = found[k];
                int end = x.Index + x.Length, depth = 0;
                for (; end < st.Length; end++)
                    if (st[end] == '(') depth++;
                    else if (st[end] == ')' && depth-- == 0) break;
                st = st.Substring(0, end) + " LIMIT " + x.Groups[2].Value + " " + st.Substring(end);
                st = st.Substring(0, x.Index) + "SELECT " + x.Groups[1].Value + st.Substring(x.Index + x.Length);
            }
            return st;
        }

        static readonly Regex Copia = new Regex(@"^\s*(BACKUP|RESTORE)\s+DATABASE\s+\S+\s+(?:TO|FROM)\s+DISK\s*=\s*(@\w+)(?:.*\bSTATS\s*=\s*(\d+))?", IC);

        // BACKUP DATABASE x TO DISK = @path / RESTORE DATABASE x FROM DISK = @path [WITH ..., STATS = n]:
        // the data file copied page by page into or out of the backup file, "n percent processed." as
        // SQL Server reports it.
        void CopiaDatabase(Match k, Dictionary<string, object> pars, Tokens t, byte done)
        {
            string path = Convert.ToString(pars[k.Groups[2].Value], Inv);
            bool backup = k.Groups[1].Value.ToUpperInvariant() == "BACKUP";
            int stats = k.Groups[3].Success ? int.Parse(k.Groups[3].Value) : 0, next = stats;
            if (!backup && !File.Exists(path)) throw new FileNotFoundException("Cannot open backup device '" + path + "'. Operating system error 2.");
            Action<int> stato = pct => { for (; stats > 0 && next <= pct; next += stats) t.Info(3211, next + " percent processed."); };
            // RESTORE overwrites the live data file through SQLite's backup while other
            // connections stay open. SQL Server refuses a restore while the database is in use.
            using (var file = new SQLiteConnection("Data Source=" + path))
            {
                file.Open();
                (backup ? db : file).BackupDatabase(backup ? file : db, "main", "main", 1, (a, an, b, bn, pages, remaining, total, retry) =>
                {
                    stato((total - remaining) * 100 / total);
                    return true;
                }, 0);
            }
            stato(100);
            t.Done(done, More, 0, 0);
        }

        void Statement(string st, Dictionary<string, object> pars, Session s, Tokens t, byte done)
        {
            var k = Copia.Match(st);
            if (k.Success) { CopiaDatabase(k, pars, t, done); return; }
            var set = Regex.Match(st, @"^\s*SET\s+(\w+)\s+(ON|OFF)\s*$", IC);
            if (set.Success) // session options; FMTONLY ON (FillSchema) returns metadata and no rows
            {
                // Only FMTONLY is kept. Any other SET option, such as NOCOUNT, gets a DONE and is
                // otherwise ignored, whereas SQL Server applies it; NOCOUNT ON there would drop
                // the row counts.
                if (set.Groups[1].Value.Equals("FMTONLY", StringComparison.OrdinalIgnoreCase)) s.FmtOnly = set.Groups[2].Value.ToUpperInvariant() == "ON";
                t.Done(done, More, 0, 0);
                return;
            }
            string verb = Regex.Match(st, @"^\s*(?:--[^\n]*\n\s*)*(\w+)").Groups[1].Value.ToUpperInvariant();
            if (s.FmtOnly && verb != "SELECT") { t.Done(done, More, 0, 0); return; }
            ushort cmd = (ushort)(verb == "SELECT" ? 0xC1 : verb == "INSERT" ? 0xC3 : verb == "DELETE" ? 0xC4 : verb == "UPDATE" ? 0xC5 : 0);
            using (var c = new SQLiteCommand(st, db))
            {
                foreach (var p in pars)
                    if (Regex.IsMatch(st, Regex.Escape(p.Key) + @"(?!\w)", IC)) c.Parameters.AddWithValue(p.Key, p.Value);
                using (var r = c.ExecuteReader(s.FmtOnly ? CommandBehavior.SchemaOnly : CommandBehavior.Default))
                {
                    if (r.FieldCount == 0)
                    {
                        t.Done(done, (ushort)(More | (r.RecordsAffected >= 0 ? Count : 0)), cmd, Math.Max(r.RecordsAffected, 0));
                        return;
                    }
                    var rows = new List<object[]>();
                    while (!s.FmtOnly && r.Read()) { var v = new object[r.FieldCount]; r.GetValues(v); rows.Add(v); }
                    var cols = new Col[r.FieldCount];
                    for (int i = 0; i < cols.Length; i++) cols[i] = Col.Of(r.GetName(i), r.GetDataTypeName(i), rows, i);
                    t.B(0x81); t.U16(cols.Length); // COLMETADATA
                    foreach (var col in cols)
                    {
                        t.U32(0); t.U16(0x0009); t.B(col.Type); // user type, flags (nullable, updatable unknown), type
                        if (col.Type == 0xE7) { t.U16(col.Len); t.Bytes(new byte[] { 0x09, 0x04, 0xD0, 0x00, 0x34 }); } else t.B((byte)col.Len);
                        t.Bytes(Tokens.BVarChar(col.Name));
                    }
                    foreach (var row in rows)
                    {
                        t.B(0xD1); // ROW
                        for (int i = 0; i < cols.Length; i++) cols[i].Write(t, row[i]);
                    }
                    t.Done(done, More | Count, cmd, rows.Count);
                }
            }
        }

        // A result column: its TDS type from the declared type (as in Schema.sql), or from the values
        // for an expression.
        class Col
        {
            public string Name; public byte Type; public int Len;

            public static Col Of(string name, string decl, List<object[]> rows, int i)
            {
                decl = (decl ?? "").Trim().ToLowerInvariant();
                if (decl == "") // an expression: its type from its values, int when there are none
                {
                    decl = "int";
                    foreach (var row in rows)
                        if (row[i] is string) decl = "nvarchar(4000)";
                        else if (row[i] is double) decl = "float";
                        else if (row[i] is long && (long)row[i] != (int)(long)row[i] && decl == "int") decl = "bigint";
                }
                var col = new Col { Name = name, Type = 0x26, Len = 4 };
                var n = Regex.Match(decl, @"^n?(var)?char\s*\(\s*(\d+)\s*\)");
                // char and varchar columns are described as nvarchar (0xE7), two bytes per
                // character, where SQL Server would send them as varchar with their own collation.
                if (n.Success) { col.Type = 0xE7; col.Len = Math.Min(int.Parse(n.Groups[2].Value), 4000) * 2; }
                else if (decl == "int" || decl == "integer" || decl == "tinyint" || decl == "smallint") { }
                else if (decl == "bigint") col.Len = 8;
                else if (decl == "bit") { col.Type = 0x68; col.Len = 1; }
                else if (decl == "datetime") { col.Type = 0x6F; col.Len = 8; }
                else if (decl == "uniqueidentifier") { col.Type = 0x24; col.Len = 16; }
                else if (decl == "float" || decl == "real") { col.Type = 0x6D; col.Len = 8; }
                else { col.Type = 0xE7; col.Len = 8000; }
                return col;
            }

            public void Write(Tokens t, object v)
            {
                if (v == null || v is DBNull) { if (Type == 0xE7) t.U16(0xFFFF); else t.B(0); return; }
                switch (Type)
                {
                    case 0xE7:
                        var b = Encoding.Unicode.GetBytes(v is DateTime || v is Guid ? Text(v) : Convert.ToString(v, Inv));
                        t.U16(b.Length); t.Bytes(b); break;
                    case 0x26: t.B((byte)Len); if (Len == 4) t.I32(Convert.ToInt32(v)); else t.I64(Convert.ToInt64(v)); break;
                    case 0x68: t.B(1); t.B((byte)(Convert.ToBoolean(v) ? 1 : 0)); break;
                    case 0x6D: t.B(8); t.Bytes(BitConverter.GetBytes(Convert.ToDouble(v))); break;
                    case 0x24: t.B(16); t.Bytes((v is Guid ? (Guid)v : new Guid(v.ToString())).ToByteArray()); break;
                    default:
                        var d = v is DateTime ? (DateTime)v : DateTime.Parse(v.ToString(), Inv);
                        long ticks = (long)Math.Round(d.TimeOfDay.Ticks * 3 / 100000.0);
                        int days = (d.Date - Base1900).Days;
                        if (ticks >= 300L * 86400) { ticks = 0; days++; }
                        t.B(8); t.I32(days); t.U32((uint)ticks); break;
                }
            }
        }

        // The token stream of one response.
        class Tokens
        {
            readonly MemoryStream ms = new MemoryStream();
            int lastDone = -1;
            public int Length { get { return (int)ms.Length; } }
            public byte[] ToArray() { return ms.ToArray(); }
            public void B(byte b) { ms.WriteByte(b); }
            public void Bytes(byte[] b) { ms.Write(b, 0, b.Length); }
            public void U16(int v) { Bytes(BitConverter.GetBytes((ushort)v)); }
            public void U32(uint v) { Bytes(BitConverter.GetBytes(v)); }
            public void I32(int v) { Bytes(BitConverter.GetBytes(v)); }
            public void I64(long v) { Bytes(BitConverter.GetBytes(v)); }

            public static byte[] BVarChar(string s)
            {
                var b = new byte[1 + s.Length * 2];
                b[0] = (byte)s.Length;
                Encoding.Unicode.GetBytes(s, 0, s.Length, b, 1);
                return b;
            }

            public void Done(byte token, ushort status, ushort cmd, long count)
            {
                B(token); lastDone = Length; U16(status); U16(cmd); I64(count);
            }

            // The last DONE of a batch has no DONE_MORE.
            public void EndBatch()
            {
                if (lastDone < 0) { Done(0xFD, 0, 0, 0); return; }
                var b = ms.GetBuffer();
                b[lastDone] &= 0xFE;
            }

            public void EnvChange(byte type, byte[] nuovo, byte[] vecchio)
            {
                B(0xE3); U16(1 + nuovo.Length + vecchio.Length); B(type); Bytes(nuovo); Bytes(vecchio);
            }

            public void Error(string message) { Message(0xAA, 50000, 16, message); } // class 16: the statement failed
            public void Info(int number, string message) { Message(0xAB, number, 0, message); }

            void Message(byte token, int number, byte cls, string message)
            {
                var e = new Tokens();
                // Every error has number 50000 and state 1, so SqlException.Number always reads
                // 50000. SQL Server sends the number and state of the actual failure.
                e.I32(number); e.B(1); e.B(cls); // number, state, class
                message = message.Length > 4000 ? message.Substring(0, 4000) : message;
                e.U16(message.Length); e.Bytes(Encoding.Unicode.GetBytes(message));
                // The server name is always "SqlServer", the procedure name is empty and the line
                // number is 1. SQL Server sends its instance name and the line of the batch that
                // failed.
                e.Bytes(BVarChar("SqlServer")); e.Bytes(BVarChar("")); e.I32(1);
                B(token); U16(e.Length); Bytes(e.ToArray());
            }
        }
    }
}
