// Stand-in for the vendor's licence server: ZendaDor's online registration (Locking.PerformRegistrationOnline)
// posts its details here, at the address of the setting "Licence:Server" (default http://localhost:8731/licence/).
// It issues no licence: every request is refused with 403 and a short reason.
// Usage: mono LicenceServer.exe [prefix, default http://localhost:8731/licence/]
using System;
using System.Net;
using System.Text;

namespace LicenceServer
{
    public static class Program
    {
        public static void Main(string[] args)
        {
            string prefix = args.Length > 0 ? args[0] : "http://localhost:8731/licence/";
            HttpListener listener = new HttpListener();
            listener.Prefixes.Add(prefix);
            listener.Start();
            Console.WriteLine("Licence server stand-in listening on " + prefix + " (refuses every registration)");
            while (true)
            {
                HttpListenerContext ctx = listener.GetContext();
                byte[] body = Encoding.UTF8.GetBytes("No licence is issued for this installation.");
                ctx.Response.StatusCode = 403;
                ctx.Response.ContentType = "text/plain; charset=utf-8";
                ctx.Response.OutputStream.Write(body, 0, body.Length);
                ctx.Response.Close();
                Console.WriteLine(DateTime.UtcNow.ToString("u") + " refused " + ctx.Request.HttpMethod + " " + ctx.Request.Url);
            }
        }
    }
}
