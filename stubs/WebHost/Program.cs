// Stand-in for xsp4: Debian's mono-xsp4 (4.2) can't start under Mono 6.8, because its server classes
// need TLS types that Mono.Security no longer holds. This host serves one ASP.NET application with
// Mono's own System.Web, as xsp4 does: an HttpListener on the address and port takes the requests,
// and the application's domain (ApplicationHost) runs each one through HttpRuntime. The domain is
// made again when ASP.NET unloads it (a changed bin/ or Web.config).
// Usage: mono WebHost.exe --address 127.0.0.1 --port 8080 --root site
// (WebHost.exe must also stand in the site's bin/, where the application's domain loads it from.)
using System;
using System.IO;
using System.Net;
using System.Threading;
using System.Web.Hosting;

namespace WebHost
{
    public static class Program
    {
        static string root;
        static Host host;
        static readonly object gate = new object();

        static int Main(string[] args)
        {
            string address = "127.0.0.1", port = "8080";
            root = ".";
            for (int i = 0; i + 1 < args.Length; i += 2)
            {
                switch (args[i])
                {
                    case "--address": address = args[i + 1]; break;
                    case "--port": port = args[i + 1]; break;
                    case "--root": root = args[i + 1]; break;
                    default: Console.Error.WriteLine("usage: WebHost.exe --address A --port P --root DIR"); return 2;
                }
            }
            root = Path.GetFullPath(root);
            var listener = new HttpListener();
            listener.Prefixes.Add("http://" + address + ":" + port + "/");
            listener.Start();
            Console.WriteLine("Serving " + root + " on http://" + address + ":" + port + "/");
            while (true)
            {
                HttpListenerContext context = listener.GetContext();
                ThreadPool.QueueUserWorkItem(_ => Serve(context));
            }
        }

        // The index files that xsp4 looks for in a folder, in its order.
        static readonly string[] IndexFiles = { "Default.aspx", "default.aspx", "index.aspx", "index.html", "index.htm", "Default.htm", "default.htm" };

        static void Serve(HttpListenerContext context)
        {
            // A folder is answered, as xsp4 does, by a redirect to its address with a closing slash,
            // then by its first index file.
            string path = Uri.UnescapeDataString(context.Request.Url.AbsolutePath);
            string folder = Path.Combine(root, path.TrimStart('/'));
            if (Directory.Exists(folder))
            {
                if (!path.EndsWith("/"))
                {
                    context.Response.StatusCode = 301;
                    context.Response.RedirectLocation = context.Request.Url.AbsolutePath + "/" + context.Request.Url.Query;
                    context.Response.Close();
                    return;
                }
                foreach (string index in IndexFiles)
                    if (File.Exists(Path.Combine(folder, index))) { path += index; break; }
            }
            var connection = new Connection(context, path);
            for (int attempt = 0; ; attempt++)
            {
                Host h;
                lock (gate)
                {
                    if (host == null) host = (Host)ApplicationHost.CreateApplicationHost(typeof(Host), "/", root);
                    h = host;
                }
                try
                {
                    h.Process(connection);
                    return;
                }
                catch (AppDomainUnloadedException) when (attempt < 3)
                {
                    lock (gate) if (host == h) host = null;
                }
                catch (Exception e)
                {
                    Console.Error.WriteLine(e);
                    connection.Fail();
                    return;
                }
            }
        }
    }

    /// <summary>What the application's domain reads of a request (copied across the domains).</summary>
    [Serializable]
    public class RequestData
    {
        public string Verb, Path, Query, RawUrl, Protocol, LocalAddress, RemoteAddress;
        public int LocalPort, RemotePort;
        public string[][] Headers;
        public byte[] Body;
    }

    /// <summary>One request of the listener, in the listener's domain; the application's domain answers through it.</summary>
    public class Connection : MarshalByRefObject
    {
        readonly HttpListenerContext context;
        bool started;

        readonly string path;

        public Connection(HttpListenerContext context, string path)
        {
            this.context = context;
            this.path = path;
        }

        public override object InitializeLifetimeService() { return null; }

        public RequestData Read()
        {
            HttpListenerRequest r = context.Request;
            var d = new RequestData
            {
                Verb = r.HttpMethod,
                Path = path,
                Query = r.Url.Query.TrimStart('?'),
                RawUrl = r.RawUrl,
                Protocol = "HTTP/" + r.ProtocolVersion,
                LocalAddress = r.LocalEndPoint.Address.ToString(),
                LocalPort = r.LocalEndPoint.Port,
                RemoteAddress = r.RemoteEndPoint.Address.ToString(),
                RemotePort = r.RemoteEndPoint.Port,
                Headers = new string[r.Headers.Count][],
            };
            for (int i = 0; i < r.Headers.Count; i++) d.Headers[i] = new[] { r.Headers.GetKey(i), r.Headers.Get(i) };
            var body = new MemoryStream();
            if (r.HasEntityBody) r.InputStream.CopyTo(body);
            d.Body = body.ToArray();
            return d;
        }

        public void Status(int code, string description)
        {
            context.Response.StatusCode = code;
            context.Response.StatusDescription = description;
        }

        public void Header(string name, string value)
        {
            HttpListenerResponse response = context.Response;
            if (string.Equals(name, "Content-Length", StringComparison.OrdinalIgnoreCase)) response.ContentLength64 = long.Parse(value);
            else if (string.Equals(name, "Content-Type", StringComparison.OrdinalIgnoreCase)) response.ContentType = value;
            else if (string.Equals(name, "Location", StringComparison.OrdinalIgnoreCase)) response.RedirectLocation = value;
            else if (string.Equals(name, "Set-Cookie", StringComparison.OrdinalIgnoreCase)) response.Headers.Add(name, value);
            else if (!string.Equals(name, "Transfer-Encoding", StringComparison.OrdinalIgnoreCase)
                && !string.Equals(name, "Connection", StringComparison.OrdinalIgnoreCase)
                && !string.Equals(name, "Keep-Alive", StringComparison.OrdinalIgnoreCase)) response.Headers.Set(name, value);
        }

        public void Write(byte[] data)
        {
            started = true;
            context.Response.OutputStream.Write(data, 0, data.Length);
        }

        public void End()
        {
            try { context.Response.Close(); } catch (Exception) { }
        }

        public void Fail()
        {
            try
            {
                if (!started) context.Response.StatusCode = 500;
                context.Response.Close();
            }
            catch (Exception) { }
        }
    }

    /// <summary>Lives in the application's domain and runs each request there.</summary>
    public class Host : MarshalByRefObject
    {
        public override object InitializeLifetimeService() { return null; }

        public void Process(Connection connection)
        {
            var request = new Request(connection, connection.Read());
            System.Web.HttpRuntime.ProcessRequest(request);
            request.Ended.WaitOne();
        }
    }

    /// <summary>The request as HttpRuntime sees it: read from RequestData, answered through the Connection.</summary>
    public class Request : SimpleWorkerRequest
    {
        readonly Connection connection;
        readonly RequestData data;
        readonly MemoryStream output = new MemoryStream();
        bool headersSent;
        public readonly ManualResetEvent Ended = new ManualResetEvent(false);

        public Request(Connection connection, RequestData data)
            : base(data.Path.TrimStart('/'), data.Query, TextWriter.Null)
        {
            this.connection = connection;
            this.data = data;
        }

        public override string GetHttpVerbName() { return data.Verb; }
        public override string GetHttpVersion() { return data.Protocol; }
        public override string GetRawUrl() { return data.RawUrl; }
        public override string GetUriPath() { return data.Path; }
        public override string GetFilePath() { return data.Path; }
        public override string GetPathInfo() { return ""; }
        public override string GetFilePathTranslated() { return Path.Combine(GetAppPathTranslated(), data.Path.TrimStart('/')); }
        public override string GetQueryString() { return data.Query; }
        public override string GetLocalAddress() { return data.LocalAddress; }
        public override int GetLocalPort() { return data.LocalPort; }
        public override string GetRemoteAddress() { return data.RemoteAddress; }
        public override int GetRemotePort() { return data.RemotePort; }
        public override string GetServerName() { return data.LocalAddress; }

        public override string GetKnownRequestHeader(int index) { return GetUnknownRequestHeader(GetKnownRequestHeaderName(index)); }

        public override string GetUnknownRequestHeader(string name)
        {
            foreach (string[] h in data.Headers)
                if (string.Equals(h[0], name, StringComparison.OrdinalIgnoreCase)) return h[1];
            return null;
        }

        public override string[][] GetUnknownRequestHeaders()
        {
            var list = new System.Collections.Generic.List<string[]>();
            foreach (string[] h in data.Headers)
                if (GetKnownRequestHeaderIndex(h[0]) < 0) list.Add(h);
            return list.ToArray();
        }

        public override byte[] GetPreloadedEntityBody() { return data.Body; }
        public override int GetPreloadedEntityBodyLength() { return data.Body.Length; }
        public override int GetTotalEntityBodyLength() { return data.Body.Length; }
        public override bool IsEntireEntityBodyIsPreloaded() { return true; }
        public override int ReadEntityBody(byte[] buffer, int size) { return 0; }

        public override void SendStatus(int statusCode, string statusDescription) { connection.Status(statusCode, statusDescription); }
        public override void SendKnownResponseHeader(int index, string value) { connection.Header(GetKnownResponseHeaderName(index), value); }
        public override void SendUnknownResponseHeader(string name, string value) { connection.Header(name, value); }

        public override void SendResponseFromMemory(byte[] data, int length) { output.Write(data, 0, length); }

        public override void SendResponseFromFile(string filename, long offset, long length)
        {
            using (var f = new FileStream(filename, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)) Copy(f, offset, length);
        }

        public override void SendResponseFromFile(IntPtr handle, long offset, long length)
        {
            using (var f = new FileStream(new Microsoft.Win32.SafeHandles.SafeFileHandle(handle, false), FileAccess.Read)) Copy(f, offset, length);
        }

        void Copy(Stream f, long offset, long length)
        {
            if (length < 0) length = f.Length - offset;
            f.Seek(offset, SeekOrigin.Begin);
            var buffer = new byte[64 * 1024];
            int n;
            while (length > 0 && (n = f.Read(buffer, 0, (int)Math.Min(buffer.Length, length))) > 0)
            {
                output.Write(buffer, 0, n);
                length -= n;
            }
        }

        public override void FlushResponse(bool finalFlush)
        {
            headersSent = true;
            if (output.Length > 0) connection.Write(output.ToArray());
            output.SetLength(0);
        }

        public override bool HeadersSent() { return headersSent; }

        public override void EndOfRequest()
        {
            FlushResponse(true);
            connection.End();
            Ended.Set();
        }
    }
}
