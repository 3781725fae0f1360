// Stands in for the three remote services CoolSim and PriroLio call: the simulation platform's
// REST API (PlatformService.cs), the old SOAP service with its upload and download pages
// (LegacyService.cs) and the solver (RSF) SOAP service (SolverService.cs). It listens on
// 127.0.0.1 only. Every sign-in, subscription and licence answer refuses, and every job call is
// answered as the services answer a caller that is not signed in. It computes nothing.
//
//   mono CoolSimServices.exe [port]        (else the COOLSIM_SERVICES_PORT variable, else 8765)

using System;
using System.IO;
using System.Net;
using System.Text;
using System.Threading;

namespace CoolSimServices
{
    public sealed class Server : IDisposable
    {
        private readonly HttpListener m_listener = new HttpListener();
        private Thread m_thread;

        public Server(int port)
        {
            Port = port;
            BaseUrl = "http://127.0.0.1:" + port;
            m_listener.Prefixes.Add(BaseUrl + "/");
        }

        public int Port { get; private set; }

        /// <summary>http://127.0.0.1:port, with no trailing slash.</summary>
        public string BaseUrl { get; private set; }

        public void Start()
        {
            m_listener.Start();
            m_thread = new Thread(serve) { IsBackground = true, Name = "CoolSimServices" };
            m_thread.Start();
        }

        public void Dispose()
        {
            if (m_listener.IsListening)
                m_listener.Stop();
            m_listener.Close();
        }

        private void serve()
        {
            while (m_listener.IsListening)
            {
                HttpListenerContext context;
                try
                {
                    context = m_listener.GetContext();
                }
                catch (Exception)
                {
                    return;
                }
                ThreadPool.QueueUserWorkItem(answer, context);
            }
        }

        private static void answer(object state)
        {
            HttpListenerContext context = (HttpListenerContext)state;
            try
            {
                string path = context.Request.Url.AbsolutePath;
                byte[] body;
                using (MemoryStream read = new MemoryStream())
                {
                    context.Request.InputStream.CopyTo(read);
                    body = read.ToArray();
                }
                Console.WriteLine("{0} {1}", context.Request.HttpMethod, context.Request.Url.PathAndQuery);
                if (path.StartsWith("/api/", StringComparison.Ordinal))
                    PlatformService.Answer(context, path);
                else if (path.EndsWith("RSFInterface.php", StringComparison.OrdinalIgnoreCase)
                         || path.StartsWith("/view/", StringComparison.OrdinalIgnoreCase))
                    LegacyService.Answer(context, path, body);
                else
                    SolverService.Answer(context, body);
            }
            catch (Exception e)
            {
                Console.Error.WriteLine(e);
                try { Reply(context.Response, 500, "text/plain", e.Message); } catch (Exception) { }
            }
        }

        public static void Reply(HttpListenerResponse response, int status, string contentType, string text)
        {
            byte[] data = Encoding.UTF8.GetBytes(text);
            response.StatusCode = status;
            response.ContentType = contentType + "; charset=utf-8";
            response.ContentLength64 = data.Length;
            response.OutputStream.Write(data, 0, data.Length);
            response.Close();
        }
    }

    public static class Program
    {
        public static int Main(string[] args)
        {
            string text = args.Length > 0 ? args[0] : Environment.GetEnvironmentVariable("COOLSIM_SERVICES_PORT");
            int port;
            if (!int.TryParse(string.IsNullOrEmpty(text) ? "8765" : text, out port))
            {
                Console.Error.WriteLine("usage: CoolSimServices.exe [port]");
                return 2;
            }
            using (Server server = new Server(port))
            {
                server.Start();
                Console.WriteLine("CoolSim services stand-in on {0}", server.BaseUrl);
                Console.WriteLine("  COOLSIM_PLATFORM_URL={0}", server.BaseUrl);
                Console.WriteLine("  RSFLib_URL={0}/fluent/services/MsgApi", server.BaseUrl);
                Console.WriteLine("  SOAP endpoint setting: {0}/RSFInterface.php", server.BaseUrl);
                Thread.Sleep(Timeout.Infinite);
            }
            return 0;
        }
    }
}
