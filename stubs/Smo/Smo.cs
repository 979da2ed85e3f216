// Stand-in for SQL Server Management Objects (SMO), the members that 178_AlreTro's FormBack and
// FormRstore call: a Server and its connection (Windows login, as SMO's default), and Backup/Restore
// of a database to/from a file device. The work is the T-SQL that SMO sends (BACKUP/RESTORE DATABASE
// ... DISK, STATS), with the names and paths as parameters; as SMO does, PercentComplete is raised for
// the server's "n percent processed." messages (3211) and Complete for its "... successfully
// processed" message (3014).
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using Microsoft.SqlServer.Management.Common;

namespace Microsoft.SqlServer.Management.Common
{
    /// <summary>The connection of a Server: opened by Connect with the Windows login, closed by Disconnect.</summary>
    public class ServerConnection
    {
        readonly string _server;
        public ServerConnection(string server) { _server = server; }
        /// <summary>Seconds.</summary>
        public int ConnectTimeout { get; set; } = 15;
        public SqlConnection SqlConnectionObject { get; private set; }

        public void Connect()
        {
            if (SqlConnectionObject != null) return;
            var cn = new SqlConnection(new SqlConnectionStringBuilder { DataSource = _server, IntegratedSecurity = true, ConnectTimeout = ConnectTimeout }.ConnectionString);
            cn.Open();
            SqlConnectionObject = cn;
        }

        public bool IsOpen => SqlConnectionObject != null && SqlConnectionObject.State == System.Data.ConnectionState.Open;

        public void Disconnect()
        {
            SqlConnectionObject?.Close();
            SqlConnectionObject = null;
        }
    }

    public class ServerMessageEventArgs : EventArgs
    {
        public ServerMessageEventArgs(SqlError error) { Error = error; }
        public SqlError Error { get; }
    }

    public delegate void ServerMessageEventHandler(object sender, ServerMessageEventArgs e);
}

namespace Microsoft.SqlServer.Management.Smo
{
    public class Server
    {
        /// <summary>The local default instance.</summary>
        public Server() : this("localhost") { }
        public Server(string name) { Name = name; ConnectionContext = new ServerConnection(name); }
        public string Name { get; }
        public ServerConnection ConnectionContext { get; }
    }

    public enum DeviceType { LogicalDevice, Tape, File, Pipe, VirtualDevice, Url }
    public enum BackupActionType { Database, Files, Log }
    public enum RestoreActionType { Database, Files, OnlinePage, OnlineFiles, Log }
    public enum BackupTruncateLogType { TruncateOnly, NoTruncate, Truncate }

    public class BackupDeviceItem
    {
        public BackupDeviceItem(string name, DeviceType deviceType) { Name = name; DeviceType = deviceType; }
        public string Name { get; set; }
        public DeviceType DeviceType { get; set; }
    }

    public class BackupDeviceList : List<BackupDeviceItem> { }

    public class PercentCompleteEventArgs : EventArgs
    {
        public PercentCompleteEventArgs(int percent, string message) { Percent = percent; Message = message; }
        public int Percent { get; }
        public string Message { get; }
    }

    public delegate void PercentCompleteEventHandler(object sender, PercentCompleteEventArgs e);

    public abstract class BackupRestoreBase
    {
        public string Database { get; set; }
        public BackupDeviceList Devices { get; } = new BackupDeviceList();
        public int PercentCompleteNotification { get; set; } = 10;
        public bool Checksum { get; set; }
        public bool ContinueAfterError { get; set; }
        /// <summary>The backup set's name (Backup.BackupSetName).</summary>
        protected string SetName;
        public event PercentCompleteEventHandler PercentComplete;
        public event ServerMessageEventHandler Complete;

        /// <summary>Runs "verb DATABASE @database to/from DISK = @d0, ... WITH options" on the server's connection.</summary>
        protected void Run(Server server, string verb, string direction, List<string> options)
        {
            server.ConnectionContext.Connect();
            var cn = server.ConnectionContext.SqlConnectionObject;
            var cmd = new SqlCommand { Connection = cn, CommandTimeout = 0 };
            cmd.Parameters.AddWithValue("@database", Database);
            var disks = new List<string>();
            foreach (var d in Devices)
            {
                if (d.DeviceType != DeviceType.File) throw new NotSupportedException("only file devices");
                disks.Add("DISK = @d" + disks.Count);
                cmd.Parameters.AddWithValue("@d" + (disks.Count - 1), d.Name);
            }
            if (!string.IsNullOrEmpty(SetName)) { options.Add("NAME = @name"); cmd.Parameters.AddWithValue("@name", SetName); }
            if (PercentCompleteNotification > 0) options.Add("STATS = " + PercentCompleteNotification);
            if (Checksum) options.Add("CHECKSUM");
            if (ContinueAfterError) options.Add("CONTINUE_AFTER_ERROR");
            cmd.CommandText = verb + " DATABASE @database " + direction + " " + string.Join(", ", disks) + (options.Count > 0 ? " WITH " + string.Join(", ", options) : "");
            SqlInfoMessageEventHandler messages = (s, e) =>
            {
                foreach (SqlError error in e.Errors)
                {
                    if (error.Number == 3211) PercentComplete?.Invoke(this, new PercentCompleteEventArgs(int.Parse(error.Message.Split(' ')[0]), error.Message));
                    else if (error.Number == 3014) Complete?.Invoke(this, new ServerMessageEventArgs(error));
                }
            };
            cn.InfoMessage += messages;
            try { cmd.ExecuteNonQuery(); }
            finally { cn.InfoMessage -= messages; }
        }
    }

    public class Backup : BackupRestoreBase
    {
        public BackupActionType Action { get; set; }
        public string BackupSetName { get; set; }
        public bool Initialize { get; set; }
        public bool Incremental { get; set; }
        public BackupTruncateLogType LogTruncation { get; set; }

        public void SqlBackup(Server server)
        {
            if (Action != BackupActionType.Database || Incremental) throw new NotSupportedException("only full database backups");
            var options = new List<string>();
            if (Initialize) options.Add("INIT");
            SetName = BackupSetName;
            Run(server, "BACKUP", "TO", options);
        }
    }

    public class Restore : BackupRestoreBase
    {
        public RestoreActionType Action { get; set; }

        public void SqlRestore(Server server)
        {
            if (Action != RestoreActionType.Database) throw new NotSupportedException("only database restores");
            Run(server, "RESTORE", "FROM", new List<string>());
        }
    }
}
