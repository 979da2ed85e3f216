// Stands in for SQL Server: what the database maintenance tool (178_AlreTro) asks of the server:
// BACKUP/RESTORE DATABASE to and from a file (also as SMO, stubs/Smo, sends them), the detach and
// attach of a database's files (sp_detach_db, sp_attach_db, and the name in a primary file, DBCC
// CHECKPRIMARYFILE), the install's procedures, and the licence dongle's, which find no dongle.
// A backup file, and a database's data file (.mdf) out of the server, is the SQLite file itself.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using Microsoft.Data.Sqlite;

namespace SqlServerStandIn
{
    static class AlreTro
    {
        static readonly Regex BackupRestore = new Regex(@"^\s*(backup|restore)\s+database\s+(\S+)\s+(?:to|from)\s+disk\s*=\s*(@\w+|N?'(?:[^']|'')*'|[^\s,]+)(.*)$", RegexOptions.IgnoreCase | RegexOptions.Singleline);

        /// <summary>
        /// BACKUP DATABASE db TO DISK = file (the database copied into the file, which it replaces),
        /// RESTORE DATABASE db FROM DISK = file (the database, made when missing, becomes the file's),
        /// with "n percent processed." messages for STATS = n; and the batch of DBCC CHECKPRIMARYFILE
        /// that gives a data file's database name. False for other SQL.
        /// </summary>
        public static bool Statement(Store store, string statement, List<RpcParam> ps, TdsWriter w, byte doneToken)
        {
            if (Regex.IsMatch(statement, @"\bdbcc\s+checkprimaryfile\b", RegexOptions.IgnoreCase))
            {
                string file = ps.Count > 0 ? TypeInfo.Text(ps[0].Value) : "";
                if (!System.IO.File.Exists(file)) return Fail(w, doneToken, 5120, "Unable to open the physical file \"" + file + "\". Operating system error 2.");
                string name = file.Substring(Math.Max(file.LastIndexOf('/'), file.LastIndexOf('\\')) + 1);
                name = Regex.Replace(name, @"(_data)?\.\w+$", "", RegexOptions.IgnoreCase);
                ResultSet.Of(new[] { "Value" }, new[] { new object[] { name } }).Write(w, doneToken);
                return true;
            }
            var m = BackupRestore.Match(statement);
            if (!m.Success) return false;
            bool backup = m.Groups[1].Value.Equals("backup", StringComparison.OrdinalIgnoreCase);
            string verb = backup ? "BACKUP" : "RESTORE", db = Value(m.Groups[2].Value, ps), path = Value(m.Groups[3].Value, ps);
            if (Store.IsMaster(db) || (backup && !store.Exists(db)))
                return Fail(w, doneToken, 911, "Database '" + db + "' does not exist. Make sure that the name is entered correctly.", verb);
            if (!backup && !System.IO.File.Exists(path))
                return Fail(w, doneToken, 3201, "Cannot open backup device '" + path + "'. Operating system error 2(The system cannot find the file specified.).", verb);
            long pages;
            using (var from = backup ? store.Open(db) : OpenFile(path))
            using (var to = backup ? OpenFile(path) : store.Open(db))
            {
                from.BackupDatabase(to);
                using var count = to.CreateCommand();
                count.CommandText = "pragma page_count";
                pages = (long)count.ExecuteScalar();
            }
            var stats = Regex.Match(m.Groups[4].Value, @"\bstats\s*=\s*(\d+)", RegexOptions.IgnoreCase);
            for (int p = stats.Success ? int.Parse(stats.Groups[1].Value) : 101; p > 0 && p <= 100; p += int.Parse(stats.Groups[1].Value))
                w.Error(true, 3211, 0, p + " percent processed.", "");
            w.Error(true, 3014, 0, verb + " DATABASE successfully processed " + pages + " pages in 0.010 seconds.", "");
            w.Done(doneToken, 0, 0, 0);
            return true;
        }

        static SqliteConnection OpenFile(string path)
        {
            var cn = new SqliteConnection(new SqliteConnectionStringBuilder { DataSource = path, Pooling = false }.ToString());
            cn.Open();
            return cn;
        }

        /// <summary>A @parameter's value, a quoted string, or a [name].</summary>
        static string Value(string token, List<RpcParam> ps)
        {
            if (token.StartsWith("@")) return TypeInfo.Text(ps.FirstOrDefault(p => string.Equals(p.Name, token, StringComparison.OrdinalIgnoreCase))?.Value);
            if (token.EndsWith("'")) return token.Substring(token.IndexOf('\'') + 1, token.Length - token.IndexOf('\'') - 2).Replace("''", "'");
            return token.Trim('[', ']');
        }

        static bool Fail(TdsWriter w, byte doneToken, int number, string message, string verb = null)
        {
            w.Error(false, number, 16, message, "");
            if (verb != null) w.Error(false, 3013, 16, verb + " DATABASE is terminating abnormally.", "");
            w.Done(doneToken, Tds.DoneError, 0, 0);
            return true;
        }

        /// <summary>
        /// sp_detach_db @dbname: the database leaves the server's list; its data stays in the data
        /// folder as &lt;name&gt;_data.mdf, with an empty &lt;name&gt;_log.ldf, for sp_attach_db.
        /// </summary>
        [Proc("sp_detach_db")]
        static void DetachDb(ProcContext c)
        {
            string name = c.Str("dbname") ?? "";
            if (Store.IsMaster(name) || !c.Store.Exists(name)) throw new ProcError("The database '" + name + "' does not exist. Supply a valid database name.", 15010);
            string mdf = Path.Combine(c.Store.Folder, name + "_data.mdf");
            using (var db = c.Store.Open(name))
            using (var to = OpenFile(mdf)) db.BackupDatabase(to);
            System.IO.File.WriteAllBytes(Path.Combine(c.Store.Folder, name + "_log.ldf"), new byte[0]);
            SqliteConnection.ClearAllPools();
            foreach (var suffix in new[] { "", "-wal", "-shm" }) System.IO.File.Delete(c.Store.PathOf(name) + suffix);
        }

        /// <summary>sp_attach_db @dbname, @filename1 (the data file), @filename2 (the log): the files become the database &lt;dbname&gt;.</summary>
        [Proc("sp_attach_db")]
        static void AttachDb(ProcContext c)
        {
            string name = c.Str("dbname") ?? "", data = c.Str("filename1") ?? "", log = c.Str("filename2");
            if (c.Store.Exists(name)) throw new ProcError("Database '" + name + "' already exists. Choose a different database name.", 1801);
            if (!System.IO.File.Exists(data)) throw new ProcError("Unable to open the physical file \"" + data + "\". Operating system error 2.", 5120);
            System.IO.File.Move(data, c.Store.PathOf(name));
            if (log != null && System.IO.File.Exists(log)) System.IO.File.Delete(log);
            c.Store.Prepare(name);
        }

        /// <summary>The install's procedure: the SQL login @QuatatixRole for the new database (the stand-in takes every login) and the dongle's extended procedure at @RPath (which it can't load).</summary>
        [Proc("AttachDatabase")]
        static void AttachDatabase(ProcContext c) { }

        /// <summary>The full-text catalog of the database: the stand-in has no full-text search.</summary>
        [Proc("FullTextSearch")]
        static void FullTextSearch(ProcContext c) { }

        /// <summary>The licence dongle's data, read by the extended procedure xp_rockey4ND: no dongle here.</summary>
        [Proc("GetSS")]
        static void GetSS(ProcContext c) => throw new ProcError("xp_rockey4ND: 未检测到加密锁");

        /// <summary>Registers the extended procedure from the DLL in @RPath: a Windows DLL the stand-in can't load.</summary>
        [Proc("QuatatixRockey")]
        static void QuatatixRockey(ProcContext c) => throw new ProcError("Could not load the DLL " + c.Str("RPath") + ", or one of the DLLs it references.", 17750);
    }
}
