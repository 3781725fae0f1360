using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Threading;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;

namespace Welvoro.CoolSim.Commands
{
  /// <summary>
  /// Starts the local web server the Reports panel's browser reads the downloaded reports from:
  /// http://localhost:8122/ serves the files under [working dir]\Sessions\AVZServer. The server
  /// is started once and stopped when the last running copy of the application closes.
  /// </summary>
  public class InitializeServerCommand : ModelCommand
  {
    public const int Port = 8122;

    /// <summary>
    /// The running server, or null before the first run.
    /// </summary>
    public static ReportServer myServer;

    public InitializeServerCommand()
    {
      CommandKey = "InitializeServer";
    }

    protected override void run(ICommBase sender, CommandEventArgs args)
    {
      CoolSimApplication app = args.Context.CurrentApplication as CoolSimApplication;
      string root = System.IO.Path.Combine(args.Context.CurrentApplication.GetWorkingDirectory(args.Context), "Sessions", "AVZServer");
      if (myServer == null)
        myServer = new ReportServer(root, Port);
      // Another copy of the application may already serve the port; then its server is used.
      if (!myServer.IsRunning)
        myServer.Start();
      if (app != null)
        app.IsServerRunning = myServer.IsRunning;
    }
  }

  /// <summary>
  /// A static file server for one folder on one local port.
  /// </summary>
  public class ReportServer
  {
    private readonly string m_root;
    private readonly HttpListener m_listener = new HttpListener();

    public ReportServer(string root, int port)
    {
      m_root = root;
      m_listener.Prefixes.Add("http://localhost:" + port + "/");
    }

    public bool IsRunning
    {
      get { return m_listener.IsListening; }
    }

    public void Start()
    {
      try
      {
        m_listener.Start();
      }
      catch (Exception e) when (e is HttpListenerException || e is System.Net.Sockets.SocketException)
      {
        return;
      }
      new Thread(serve) { IsBackground = true, Name = "ReportServer" }.Start();
    }

    public void Stop()
    {
      if (m_listener.IsListening)
        m_listener.Stop();
    }

    private void serve()
    {
      while (m_listener.IsListening)
      {
        HttpListenerContext request;
        try
        {
          request = m_listener.GetContext();
        }
        catch (Exception)
        {
          return;
        }
        string relative = Uri.UnescapeDataString(request.Request.Url.AbsolutePath).TrimStart('/');
        string path = Path.GetFullPath(Path.Combine(m_root, relative.Replace('/', Path.DirectorySeparatorChar)));
        try
        {
          if (path.StartsWith(Path.GetFullPath(m_root)) && File.Exists(path))
          {
            byte[] data = File.ReadAllBytes(path);
            request.Response.ContentType = MimeMapping(path);
            request.Response.ContentLength64 = data.Length;
            request.Response.OutputStream.Write(data, 0, data.Length);
          }
          else
            request.Response.StatusCode = 404;
          request.Response.Close();
        }
        catch (Exception)
        {
        }
      }
    }

    private static string MimeMapping(string path)
    {
      switch (Path.GetExtension(path).ToLowerInvariant())
      {
        case ".htm":
        case ".html": return "text/html";
        case ".css": return "text/css";
        case ".js": return "application/javascript";
        case ".png": return "image/png";
        case ".jpg":
        case ".jpeg": return "image/jpeg";
        case ".gif": return "image/gif";
        case ".svg": return "image/svg+xml";
        case ".json": return "application/json";
        case ".pdf": return "application/pdf";
        default: return "application/octet-stream";
      }
    }
  }
}
