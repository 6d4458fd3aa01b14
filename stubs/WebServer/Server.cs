// Stand-in web server for ZendaDor's downloads (the real sites are not reachable here). It listens on
// http://127.0.0.1:<port>/ with HttpListener and hands each request to the first site that takes it.
// Each site answers from a data file or folder given at start: SpaceTrackSite (space-track.org, from a
// TLE text file), ItuSite (the SNL Part-B and Part-C pages, built from data files of a folder) and FileSite
// (any pages kept as files, e.g. the ITU SNL lists and the UCS data).
// The program's address settings (Browse:SpaceTrackAddress, Browse:ITUAddress, Browse:UCSAddress) point a run at it.
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Text;
using System.Threading;

namespace WebServer
{
    /// <summary>One site served by the server; returns false when the request is not its own.</summary>
    public interface ISite
    {
        bool Handle(HttpListenerContext context);
    }

    public sealed class Server : IDisposable
    {
        private readonly HttpListener listener = new HttpListener();
        private readonly List<ISite> sites = new List<ISite>();
        private Thread thread;

        public string Address { get; }

        public Server(int port)
        {
            Address = "http://127.0.0.1:" + port + "/";
            listener.Prefixes.Add(Address);
        }

        public Server Add(ISite site) { sites.Add(site); return this; }

        public void Start()
        {
            listener.Start();
            thread = new Thread(Run) { IsBackground = true, Name = "WebServer" };
            thread.Start();
        }

        private void Run()
        {
            while (listener.IsListening)
            {
                HttpListenerContext context;
                try { context = listener.GetContext(); }
                catch (HttpListenerException) { return; }
                catch (ObjectDisposedException) { return; }
                catch (InvalidOperationException) { return; }
                ThreadPool.QueueUserWorkItem(_ => Serve(context));
            }
        }

        private void Serve(HttpListenerContext context)
        {
            try
            {
                bool handled = false;
                foreach (ISite site in sites)
                    if (site.Handle(context)) { handled = true; break; }
                if (!handled) Reply(context, 404, "text/plain", "Not found: " + context.Request.Url.PathAndQuery);
            }
            catch (Exception ex)
            {
                try { Reply(context, 500, "text/plain", ex.Message); } catch (Exception) { }
            }
        }

        public static void Reply(HttpListenerContext context, int status, string contentType, string text)
        {
            byte[] bytes = Encoding.UTF8.GetBytes(text);
            context.Response.StatusCode = status;
            context.Response.ContentType = contentType + "; charset=utf-8";
            context.Response.ContentLength64 = bytes.Length;
            context.Response.OutputStream.Write(bytes, 0, bytes.Length);
            context.Response.OutputStream.Close();
        }

        /// <summary>A free loopback port, for tests.</summary>
        public static int FreePort()
        {
            var l = new System.Net.Sockets.TcpListener(IPAddress.Loopback, 0);
            l.Start();
            int port = ((IPEndPoint)l.LocalEndpoint).Port;
            l.Stop();
            return port;
        }

        public void Dispose()
        {
            if (listener.IsListening) listener.Stop();
            listener.Close();
        }

        /// <summary>WebServer --port N [--spacetrack tle.txt --user U --password P] [--files DIR]</summary>
        public static int Main(string[] args)
        {
            int port = 8080;
            string tleFile = null, user = "", password = "", folder = null;
            for (int i = 0; i + 1 < args.Length; i += 2)
            {
                switch (args[i])
                {
                    case "--port": port = int.Parse(args[i + 1]); break;
                    case "--spacetrack": tleFile = args[i + 1]; break;
                    case "--user": user = args[i + 1]; break;
                    case "--password": password = args[i + 1]; break;
                    case "--files": folder = args[i + 1]; break;
                    default: Console.Error.WriteLine("Unknown option " + args[i]); return 2;
                }
            }
            using (var server = new Server(port))
            {
                if (tleFile != null) server.Add(new SpaceTrackSite(File.ReadAllText(tleFile), user, password));
                if (folder != null) server.Add(new ItuSite(folder)).Add(new FileSite(folder));
                server.Start();
                Console.WriteLine("Listening on " + server.Address + " (Ctrl+C to stop)");
                Thread.Sleep(Timeout.Infinite);
            }
            return 0;
        }
    }

    /// <summary>
    /// Serves files of a folder by the request's path: /a/b.asp?x=1 is the file a/b.asp?x=1 if it
    /// exists, else a/b.asp.
    /// </summary>
    public sealed class FileSite : ISite
    {
        private readonly string root;

        public FileSite(string folder) { root = Path.GetFullPath(folder); }

        public bool Handle(HttpListenerContext context)
        {
            string rel = Uri.UnescapeDataString(context.Request.Url.AbsolutePath).TrimStart('/');
            string file = Path.GetFullPath(Path.Combine(root, rel));
            string withQuery = file + context.Request.Url.Query;
            if (context.Request.Url.Query != "" && File.Exists(withQuery)) file = withQuery;
            if (!file.StartsWith(root) || !File.Exists(file)) return false;
            string ext = Path.GetExtension(rel).ToLowerInvariant();
            string type = ext == ".txt" || ext == ".csv" ? "text/plain" : "text/html";
            Server.Reply(context, 200, type, File.ReadAllText(file));
            return true;
        }
    }
}
