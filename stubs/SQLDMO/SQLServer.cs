// Stand-in for SQL-DMO's SQLServer and Database (ProgId SQLDMO.SQLServer), the members that 307_FileSavePro's
// LoginForm calls to list a server's databases: Connect opens master on the server named (a Windows login when
// LoginSecure is set, as the tool sets it), Databases reads sysdatabases there. No COM is involved.
using System.Collections.Generic;
using System.Data.SqlClient;

namespace SQLDMO
{
    public class SQLServer
    {
        public int LoginTimeout = 60;
        public bool LoginSecure;
        string _connection;

        /// <summary>Connects to the server ServerName (the login is checked here, as DMO does); fails as SqlClient fails.</summary>
        public void Connect(string ServerName)
        {
            var cs = new SqlConnectionStringBuilder { DataSource = ServerName, InitialCatalog = "master", ConnectTimeout = LoginTimeout, IntegratedSecurity = LoginSecure };
            using (var cn = new SqlConnection(cs.ConnectionString)) cn.Open();
            _connection = cs.ConnectionString;
        }

        /// <summary>Ends the connection to the server; Databases needs Connect again after it.</summary>
        public void DisConnect()
        {
            _connection = null;
        }

        /// <summary>The server's databases, as sysdatabases lists them.</summary>
        public IEnumerable<Database> Databases
        {
            get
            {
                var list = new List<Database>();
                using (var cn = new SqlConnection(_connection))
                {
                    cn.Open();
                    using (var r = new SqlCommand("select name from master..sysdatabases order by name", cn).ExecuteReader())
                        while (r.Read()) list.Add(new Database { Name = r.GetString(0) });
                }
                return list;
            }
        }
    }

    public class Database
    {
        public string Name;
        /// <summary>True for SQL Server's own databases (master, model, msdb, tempdb).</summary>
        public bool SystemObject => System.Array.IndexOf(new[] { "master", "model", "msdb", "tempdb" }, Name.ToLowerInvariant()) >= 0;
    }
}
