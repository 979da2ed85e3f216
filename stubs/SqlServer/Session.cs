// Stands in for SQL Server: one client connection — pre-login, LOGIN7, SQL batches, RPC calls of
// stored procedures, transaction requests and attention.
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;
using Microsoft.Data.Sqlite;

namespace SqlServerStandIn
{
    sealed class Session
    {
        public const string Version = "Microsoft SQL Server 2019 - 15.0.2000.5 (X64) (stand-in on SQLite)";
        readonly TdsStream _tds;
        readonly Store _store;
        string _database = "master";
        /// <summary>The server name the client connected with (LOGIN7's ServerName: "127.0.0.1,1433" as SysInitVal.ini names it).</summary>
        string _serverName = "";
        SqliteConnection _db;
        SqliteTransaction _tx;
        // SET NO_BROWSETABLE ON (browse-mode metadata) and SET FMTONLY ON (metadata only), as
        // SqlClient sends them around a command run with CommandBehavior.KeyInfo / SchemaOnly.
        bool _browse, _fmtOnly;

        public Session(Stream s, Store store) { _tds = new TdsStream(s); _store = store; }

        public void Run()
        {
            try
            {
                while (true)
                {
                    var msg = _tds.Read();
                    if (msg == null) return;
                    var (type, data) = msg.Value;
                    switch (type)
                    {
                        case Tds.PreLogin: _tds.Send(Tds.Reply, PreLoginReply()); break;
                        case Tds.Login7: if (!Login(data)) return; break;
                        case Tds.SqlBatch: Reply(w => Batch(w, data)); break;
                        case Tds.Rpc: Reply(w => Rpc(w, data)); break;
                        case Tds.Transaction: Reply(w => TransactionRequest(w, data)); break;
                        case Tds.Attention: Reply(w => w.Done(Tds.TokDone, Tds.DoneAttn, 0, 0)); break;
                        default: return;
                    }
                }
            }
            catch (IOException) { }
            finally { _tx?.Dispose(); _db?.Dispose(); }
        }

        void Reply(Action<TdsWriter> body)
        {
            var w = new TdsWriter();
            try { body(w); }
            catch (Exception ex) when (!(ex is IOException))
            {
                // A request the stand-in can't serve fails as that request, not as the connection.
                Console.Error.WriteLine(ex);
                w = new TdsWriter();
                w.Error(false, 50000, 16, ex.Message, "");
                w.Done(Tds.TokDone, Tds.DoneError, 0, 0);
            }
            _tds.Send(Tds.Reply, w.Finish());
        }

        static byte[] PreLoginReply()
        {
            // options: VERSION (6 bytes), ENCRYPTION (1: not supported), INSTOPT (1), THREADID (0), MARS (1)
            var opts = new (byte token, byte[] data)[]
            {
                (0, new byte[] { 15, 0, 0x07, 0xD0, 0, 0 }),
                (1, new byte[] { 2 }),
                (2, new byte[] { 0 }),
                (3, new byte[0]),
                (4, new byte[] { 0 }),
            };
            var ms = new MemoryStream();
            int offset = opts.Length * 5 + 1;
            foreach (var (token, data) in opts)
            {
                ms.WriteByte(token); ms.WriteByte((byte)(offset >> 8)); ms.WriteByte((byte)offset);
                ms.WriteByte((byte)(data.Length >> 8)); ms.WriteByte((byte)data.Length);
                offset += data.Length;
            }
            ms.WriteByte(0xFF);
            foreach (var (_, data) in opts) ms.Write(data);
            return ms.ToArray();
        }

        bool Login(byte[] d)
        {
            int packetSize = BitConverter.ToInt32(d, 8);
            string Field(int at) => Encoding.Unicode.GetString(d, BitConverter.ToUInt16(d, at), BitConverter.ToUInt16(d, at + 2) * 2);
            string database = Field(68);
            if (database.Length == 0) database = "master";
            var w = new TdsWriter();
            if (!_store.Exists(database))
            {
                w.Error(false, 4060, 11, "Cannot open database \"" + database + "\" requested by the login. The login failed.", "");
                w.Done(Tds.TokDone, Tds.DoneError, 0, 0);
                _tds.Send(Tds.Reply, w.Finish());
                return false;
            }
            _database = database;
            _serverName = Field(52);
            _db = _store.Open(database);
            w.EnvChange(1, TdsWriter.BVar(database), TdsWriter.BVar("master"));
            w.Error(true, 5701, 0, "Changed database context to '" + database + "'.", "");
            w.EnvChange(7, Concat(new byte[] { 5 }, Tds.DefaultCollation), new byte[] { 0 });
            w.EnvChange(2, TdsWriter.BVar("us_english"), TdsWriter.BVar(""));
            if (packetSize < 512 || packetSize > 32767) packetSize = 4096;
            w.EnvChange(4, TdsWriter.BVar(packetSize.ToString()), TdsWriter.BVar(_tds.PacketSize.ToString()));
            var ack = new TdsWriter();
            ack.Byte(1); ack.Bytes(new byte[] { 0x74, 0x00, 0x00, 0x04 }); ack.BVarChar("SQL Server stand-in"); ack.Bytes(new byte[] { 15, 0, 0x07, 0xD0 });
            var ackBytes = ack.Finish();
            w.Byte(Tds.TokLoginAck); w.UShort((ushort)ackBytes.Length); w.Bytes(ackBytes);
            w.Done(Tds.TokDone, 0, 0, 0);
            _tds.Send(Tds.Reply, w.Finish());
            _tds.PacketSize = packetSize;
            return true;
        }

        static byte[] Concat(byte[] a, byte[] b) { var r = new byte[a.Length + b.Length]; a.CopyTo(r, 0); b.CopyTo(r, a.Length); return r; }

        void Batch(TdsWriter w, byte[] data)
        {
            var r = new TdsReader(data);
            r.SkipAllHeaders();
            RunSql(w, r.Rest(), new List<RpcParam>(), Tds.TokDone);
        }

        /// <summary>Runs T-SQL text statement by statement; an error stops the batch.</summary>
        void RunSql(TdsWriter w, string text, List<RpcParam> ps, byte doneToken)
        {
            foreach (var statement in TSql.Split(text))
            {
                var trimmed = statement.Trim();
                if (trimmed.StartsWith("SET ", StringComparison.OrdinalIgnoreCase))
                {
                    var set = trimmed.ToUpperInvariant().Split((char[])null, StringSplitOptions.RemoveEmptyEntries);
                    if (set.Length == 3 && set[1] == "NO_BROWSETABLE") _browse = set[2] == "ON";
                    if (set.Length == 3 && set[1] == "FMTONLY") _fmtOnly = set[2] == "ON";
                    continue;
                }
                if (_fmtOnly && !trimmed.StartsWith("select", StringComparison.OrdinalIgnoreCase)) continue;
                try
                {
                    if (QuatatixDbTo.Database(_store, trimmed, w, doneToken)) continue;
                    if (AlreTro.Statement(_store, trimmed, ps, w, doneToken)) continue;
                    if (trimmed.IndexOf("sysdatabases", StringComparison.OrdinalIgnoreCase) >= 0) ListDatabases();
                    using var cmd = _db.CreateCommand();
                    cmd.Transaction = _tx;
                    cmd.CommandText = TSql.Rewrite(statement, Version);
                    foreach (var p in ps) cmd.Parameters.AddWithValue(p.Name, TSql.Bindable(p.Value));
                    using var reader = cmd.ExecuteReader();
                    if (reader.FieldCount > 0)
                    {
                        var rs = ResultSet.Read(reader, _browse);
                        if (_fmtOnly) rs.Rows.Clear();
                        rs.Write(w, doneToken);
                    }
                    else
                    {
                        string verb = trimmed.Split(' ', '\t', '\r', '\n')[0].ToUpperInvariant();
                        ushort cur = verb == "INSERT" ? Tds.CmdInsert : verb == "DELETE" ? Tds.CmdDelete : Tds.CmdUpdate;
                        w.Done(doneToken, reader.RecordsAffected >= 0 ? Tds.DoneCount : (ushort)0, cur, Math.Max(0, reader.RecordsAffected));
                    }
                }
                catch (SqliteException ex)
                {
                    w.Error(false, 50000, 16, ex.Message, "");
                    w.Done(doneToken, Tds.DoneError, 0, 0);
                    return;
                }
            }
            if (w.Empty) w.Done(doneToken, 0, 0, 0);
        }

        /// <summary>master..sysdatabases: the database files in the data folder.</summary>
        void ListDatabases()
        {
            using var cmd = _db.CreateCommand();
            cmd.Transaction = _tx;
            cmd.CommandText = "create temp table if not exists sysdatabases (name text, dbid int, status int, sid int); delete from temp.sysdatabases;";
            cmd.ExecuteNonQuery();
            int id = 1;
            foreach (var name in _store.Names())
            {
                // status: master 24 (trunc. log on chkpt., torn page detection), the others 4194312
                // (trunc. log on chkpt., autoshrink); sid: the owner, master's 0x01 (sa).
                cmd.CommandText = "insert into temp.sysdatabases values ($n, $i, $s, $s = 24)";
                cmd.Parameters.Clear();
                cmd.Parameters.AddWithValue("$n", name); cmd.Parameters.AddWithValue("$i", id++); cmd.Parameters.AddWithValue("$s", Store.IsMaster(name) ? 24 : 4194312);
                cmd.ExecuteNonQuery();
            }
        }

        void Rpc(TdsWriter w, byte[] data)
        {
            var r = new TdsReader(data);
            r.SkipAllHeaders();
            int nameLen = r.UShort();
            string name = nameLen == 0xFFFF ? (r.UShort() == 10 ? "sp_executesql" : "?") : r.Unicode(nameLen);
            r.UShort(); // option flags
            var ps = new List<RpcParam>();
            while (!r.AtEnd)
            {
                var p = new RpcParam { Name = r.BVarChar() };
                byte status = r.Byte();
                p.Output = (status & 0x01) != 0;
                p.Type = TypeInfo.Read(r);
                p.Value = p.Type.ReadValue(r);
                if ((status & 0x02) != 0) p.Value = null; // DEFAULT
                ps.Add(p);
            }
            if (string.Equals(name, "sp_executesql", StringComparison.OrdinalIgnoreCase) && ps.Count > 0)
            {
                RunSql(w, TypeInfo.Text(ps[0].Value), ps.GetRange(Math.Min(2, ps.Count), Math.Max(0, ps.Count - 2)), Tds.TokDoneInProc);
                w.Byte(Tds.TokReturnStatus); w.Int(0);
                w.Done(Tds.TokDoneProc, 0, Tds.CmdExec, 0);
                return;
            }
            var proc = ProcContext.Find(name);
            if (proc == null)
            {
                w.Error(false, 2812, 16, "Could not find stored procedure '" + name + "'.", name);
                w.Done(Tds.TokDoneProc, Tds.DoneError, Tds.CmdExec, 0);
                return;
            }
            var own = _tx == null ? _db.BeginTransaction() : null;
            var ctx = new ProcContext(name, _db, own ?? _tx, ps, w) { Store = _store, ServerName = _serverName };
            try
            {
                proc(ctx);
                own?.Commit();
            }
            catch (Exception ex)
            {
                own?.Rollback();
                if (!(ex is ProcError || ex is SqliteException)) Console.Error.WriteLine(ex);
                w.Error(false, ex is ProcError pe ? pe.Number : 50000, 16, ex.Message, name);
                w.Done(Tds.TokDoneProc, Tds.DoneError, Tds.CmdExec, 0);
                return;
            }
            finally { own?.Dispose(); }
            w.Byte(Tds.TokReturnStatus); w.Int(ctx.Return);
            for (int i = 0; i < ps.Count; i++)
            {
                var p = ps[i];
                if (!p.Output) continue;
                w.Byte(Tds.TokReturnValue); w.UShort((ushort)i); w.BVarChar(p.Name); w.Byte(1); w.Int(0); w.UShort(0x0001);
                p.Type.Write(w);
                p.Type.WriteValue(w, p.Value);
            }
            w.Done(Tds.TokDoneProc, 0, Tds.CmdExec, 0);
        }

        /// <summary>TM_BEGIN_XACT (5), TM_COMMIT_XACT (7), TM_ROLLBACK_XACT (8) of SqlConnection.BeginTransaction.</summary>
        void TransactionRequest(TdsWriter w, byte[] data)
        {
            var r = new TdsReader(data);
            r.SkipAllHeaders();
            int request = r.UShort();
            var descriptor = new byte[] { 8, 1, 0, 0, 0, 0, 0, 0, 0 };
            if (request == 5)
            {
                _tx = _db.BeginTransaction();
                w.EnvChange(8, descriptor, new byte[] { 0 });
            }
            else if (request == 7 || request == 8)
            {
                if (request == 7) _tx?.Commit(); else _tx?.Rollback();
                _tx?.Dispose(); _tx = null;
                w.EnvChange((byte)(request == 7 ? 9 : 10), new byte[] { 0 }, descriptor);
            }
            w.Done(Tds.TokDone, 0, 0, 0);
        }
    }
}
