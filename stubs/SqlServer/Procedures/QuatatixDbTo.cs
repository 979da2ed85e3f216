// Stands in for SQL Server: what the database upgrade-import tool (222_QuatatixDbTo; its
// Cls_AddQuatatix_Sys is ZaltaTro's ClTo_A one) asks of the server: to be reached by the computer's
// name, the procedures of each database with their creation dates in sysobjects, AddQuatatix_Sys
// with its import operation, and CREATE/DROP DATABASE, by which databases come and go (the tests
// make theirs so).
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.NetworkInformation;
using System.Net.Sockets;
using System.Reflection;
using System.Text.RegularExpressions;
using Microsoft.Data.Sqlite;

namespace SqlServerStandIn
{
    static class QuatatixDbTo
    {
        /// <summary>The @InfoValue by which the tool asks for the import of the database named in @InfoName.</summary>
        const string Import = "mireMex3From3Hmis22";

        /// <summary>
        /// sysobjects, type 'P': one row per stored procedure the stand-in serves, dated when the
        /// procedure first came into the database (its creation, or the start that brought it in).
        /// A database made later, or one that got newer procedures, has the newer date.
        /// </summary>
        public static void RecordProcedures(SqliteConnection cn)
        {
            using var cmd = cn.CreateCommand();
            cmd.CommandText = "create table if not exists sysobjects (name varchar(128) not null primary key, type char(2) not null, crdate datetime not null)";
            cmd.ExecuteNonQuery();
            cmd.CommandText = "insert or ignore into sysobjects (name, type, crdate) values ($name, 'P', $now)";
            var name = cmd.Parameters.Add("$name", SqliteType.Text);
            cmd.Parameters.AddWithValue("$now", Store.Now());
            foreach (var proc in typeof(ProcContext).Assembly.GetTypes()
                         .SelectMany(t => t.GetMethods(BindingFlags.Static | BindingFlags.Public | BindingFlags.NonPublic))
                         .SelectMany(m => m.GetCustomAttributes<ProcAttribute>()).Select(a => a.Name))
            {
                name.Value = proc;
                cmd.ExecuteNonQuery();
            }
        }

        /// <summary>
        /// The IPv4 addresses of this machine's interfaces other than loopback: the tool connects to
        /// "the local server" by the computer's name, which Mono's resolver answers with these.
        /// </summary>
        public static IEnumerable<IPAddress> MachineAddresses() =>
            NetworkInterface.GetAllNetworkInterfaces().Where(n => n.OperationalStatus == OperationalStatus.Up)
                .SelectMany(n => n.GetIPProperties().UnicastAddresses).Select(a => a.Address)
                .Where(a => a.AddressFamily == AddressFamily.InterNetwork && !IPAddress.IsLoopback(a)).Distinct();

        static readonly Regex DatabaseStatement = new Regex(@"^\s*(create|drop)\s+database\s+\[?(\w+)\]?\s*$", RegexOptions.IgnoreCase);

        /// <summary>CREATE DATABASE name (tables, seed rows, procedures) and DROP DATABASE name; false for other SQL.</summary>
        public static bool Database(Store store, string statement, TdsWriter w, byte doneToken)
        {
            var m = DatabaseStatement.Match(statement);
            if (!m.Success) return false;
            string name = m.Groups[2].Value;
            bool create = m.Groups[1].Value.Equals("create", StringComparison.OrdinalIgnoreCase);
            if (create == store.Exists(name))
            {
                w.Error(false, create ? 1801 : 3701, 16, create ? "Database '" + name + "' already exists." : "Cannot drop the database '" + name + "', because it does not exist.", "");
                w.Done(doneToken, Tds.DoneError, 0, 0);
                return true;
            }
            if (create) store.Prepare(name);
            else
            {
                SqliteConnection.ClearAllPools();
                foreach (var suffix in new[] { "", "-wal", "-shm" }) File.Delete(store.PathOf(name) + suffix);
            }
            w.Done(doneToken, 0, 0, 0);
            return true;
        }

        /// <summary>
        /// Cls_AddQuatatix_Sys with @InfoValue mireMex3From3Hmis22, run in the receiving database by
        /// its administrator: clears every table of this database and fills each with the rows of
        /// the table of that name in the database @InfoName (the columns both have), so that users,
        /// settings and all other data become the exporting database's. The procedures
        /// (sysobjects) stay this database's own. Gives the count of rows carried across.
        /// </summary>
        [Proc("AddQuatatix_Sys")]
        static void AddQuatatix_Sys(ProcContext c)
        {
            if (c.Str("InfoValue") != Import) throw c.Raise("AddQuatatix_Sys: @InfoValue " + c.Str("InfoValue") + " is not served");
            c.CheckUser();
            var store = new Store(Path.GetDirectoryName(c.Db.DataSource));
            string from = c.Str("InfoName") ?? "";
            if (Store.IsMaster(from) || !store.Exists(from)) throw c.Raise("数据库 '" + from + "' 不存在");
            using var export = store.Open(from);
            int rows = 0;
            foreach (string table in Tables(c.Db, c.Tx).Where(t => t != "sysobjects"))
            {
                c.Exec("delete from \"" + table + "\"");
                var columns = Columns(c.Db, c.Tx, table).Intersect(Columns(export, null, table), StringComparer.OrdinalIgnoreCase).ToList();
                if (columns.Count == 0) continue;
                string list = string.Join(", ", columns.Select(n => "\"" + n + "\""));
                string insert = "insert into \"" + table + "\" (" + list + ") values (" + string.Join(", ", columns.Select((_, i) => "@c" + i)) + ")";
                using var read = export.CreateCommand();
                read.CommandText = "select " + list + " from \"" + table + "\"";
                using var r = read.ExecuteReader();
                while (r.Read())
                    rows += c.Exec(insert, columns.Select((_, i) => ("c" + i, r.IsDBNull(i) ? null : r.GetValue(i))).ToArray());
            }
            c.Count(rows, Tds.CmdInsert);
        }

        static List<string> Tables(SqliteConnection db, SqliteTransaction tx) =>
            Strings(db, tx, "select name from sqlite_master where type = 'table' and name not like 'sqlite%' order by name");

        static List<string> Columns(SqliteConnection db, SqliteTransaction tx, string table) =>
            Strings(db, tx, "select name from pragma_table_info($table)", table);

        static List<string> Strings(SqliteConnection db, SqliteTransaction tx, string sql, string table = null)
        {
            using var cmd = db.CreateCommand();
            cmd.Transaction = tx;
            cmd.CommandText = sql;
            if (table != null) cmd.Parameters.AddWithValue("$table", table);
            using var r = cmd.ExecuteReader();
            var list = new List<string>();
            while (r.Read()) list.Add(r.GetString(0));
            return list;
        }
    }
}
