// Stands in for SQL Server, which can't be had here: listens on 127.0.0.1 for TDS clients and keeps
// each database as a SQLite file. Usage: dotnet SqlServer.dll [settings.json [data folder]]
// (default: stubs/SqlServer/appsettings.json under the current folder, else beside the program; the data
// folder the settings' DataFolder).
using System;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Text.Json;
using System.Threading;

namespace SqlServerStandIn
{
    static class Program
    {
        /// <summary>The port listened on (getservers knows this server by it).</summary>
        public static int Port;

        static int Main(string[] args)
        {
            Encoding.RegisterProvider(CodePagesEncodingProvider.Instance);
            string settings = args.Length > 0 ? args[0] : "stubs/SqlServer/appsettings.json";
            if (!File.Exists(settings)) settings = Path.Combine(AppContext.BaseDirectory, "appsettings.json");
            var json = JsonDocument.Parse(File.ReadAllText(settings), new JsonDocumentOptions { CommentHandling = JsonCommentHandling.Skip }).RootElement;
            int port = Port = json.GetProperty("Port").GetInt32();
            string folder = args.Length > 1 ? Path.GetFullPath(args[1]) : Path.GetFullPath(Path.Combine(Path.GetDirectoryName(Path.GetFullPath(settings)), json.GetProperty("DataFolder").GetString()));
            var store = new Store(folder);
            foreach (var db in json.GetProperty("Databases").EnumerateArray()) store.Prepare(db.GetString());

            var listener = new TcpListener(IPAddress.Loopback, port);
            listener.Start();
            Console.WriteLine("SQL Server stand-in on 127.0.0.1," + port + ", data in " + folder);
            // The desktop tools reach the local server by this computer's name, which Mono resolves to
            // the machine's own addresses: those are listened on too.
            foreach (var address in QuatatixDbTo.MachineAddresses())
            {
                var other = new TcpListener(address, port);
                other.Start();
                new Thread(() => Serve(other, store)) { IsBackground = true }.Start();
            }
            Serve(listener, store);
            return 0;
        }

        static void Serve(TcpListener listener, Store store)
        {
            while (true)
            {
                var client = listener.AcceptTcpClient();
                client.NoDelay = true;
                new Thread(() =>
                {
                    using (client)
                    {
                        try { new Session(client.GetStream(), store).Run(); }
                        catch (Exception ex) { Console.Error.WriteLine(ex); }
                    }
                }) { IsBackground = true }.Start();
            }
        }
    }
}
