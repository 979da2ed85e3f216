// Stands in for SQL Server: each database is a SQLite file <name>.db in the data folder. Schema.sql
// (tables, run at every start) and Seed.sql (first start of a database only) are embedded.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using Microsoft.Data.Sqlite;

namespace SqlServerStandIn
{
    sealed class Store
    {
        public readonly string Folder;
        public Store(string folder) { Folder = folder; Directory.CreateDirectory(folder); }

        public string PathOf(string name) => System.IO.Path.Combine(Folder, name.ToLowerInvariant() + ".db");

        public static bool IsMaster(string name) => string.Equals(name, "master", StringComparison.OrdinalIgnoreCase);

        public bool Exists(string name) => IsMaster(name) || File.Exists(PathOf(name));

        /// <summary>Names of the databases, as master..sysdatabases lists them.</summary>
        public List<string> Names() =>
            new[] { "master" }.Concat(Directory.GetFiles(Folder, "*.db").Select(f => System.IO.Path.GetFileNameWithoutExtension(f)).OrderBy(n => n)).ToList();

        /// <summary>Creates the tables (and on a new file the seed rows) of one database.</summary>
        public void Prepare(string name)
        {
            bool isNew = !File.Exists(PathOf(name));
            using var cn = Open(name);
            using (var wal = cn.CreateCommand()) { wal.CommandText = "PRAGMA journal_mode=WAL"; wal.ExecuteNonQuery(); }
            Run(cn, "Schema.sql");
            QuatatixDbTo.RecordProcedures(cn);
            if (isNew) Run(cn, "Seed.sql");
        }

        static void Run(SqliteConnection cn, string resource)
        {
            using var s = typeof(Store).Assembly.GetManifestResourceStream("SqlServerStandIn." + resource);
            using var cmd = cn.CreateCommand();
            cmd.CommandText = new StreamReader(s).ReadToEnd();
            cmd.ExecuteNonQuery();
        }

        public SqliteConnection Open(string name)
        {
            var cn = new SqliteConnection(IsMaster(name) ? "Data Source=:memory:" : "Data Source=" + PathOf(name) + ";Default Timeout=30");
            cn.Open();
            AddFunctions(cn);
            return cn;
        }

        /// <summary>The T-SQL functions the program's SQL text uses, as SQLite functions.</summary>
        static void AddFunctions(SqliteConnection cn)
        {
            cn.CreateFunction("getdate", () => Now());
            cn.CreateFunction("isnull", (object a, object b) => a ?? b);
            cn.CreateFunction("len", (string s) => s?.TrimEnd(' ').Length);
        }

        public static string Now() => DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss.fff", CultureInfo.InvariantCulture);
    }
}
