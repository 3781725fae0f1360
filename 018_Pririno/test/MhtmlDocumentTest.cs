/*
 * Serves three fixed resources from an HttpListener on a free loopback port, started once for the
 * whole class on a background thread. Against that server it checks that MhtmlDocument downloads a
 * page together with its stylesheet and image, and writes them as a multipart MHTML file. It also
 * checks that FileCreationAdapter reads that file back, that ToXml lists each part, and that a
 * missing page or a port with no server gives ResourceNotFoundException. The static byte arrays
 * are both what the server sends and what the assertions compare against.
 */
using System;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using System.Xml;
using Microsoft.VisualStudio.TestTools.UnitTesting;
using Pririno.MhtmlLib.Exceptions;
using Pririno.MhtmlLib.Media.Artifacts;
using Pririno.Web.Mhtml;

namespace Pririno.Test
{
    /// <summary>
    /// Loads a page with a stylesheet and an image from a small web server on 127.0.0.1.
    /// </summary>
    [TestClass]
    public class MhtmlDocumentTest
    {
        private static readonly byte[] Html = Encoding.UTF8.GetBytes(
            "<html><head><title>Page</title><link rel=\"stylesheet\" href=\"style.css\"></head>" +
            "<body><img src=\"logo.png\"></body></html>");
        private static readonly byte[] Css = Encoding.UTF8.GetBytes("body { color: red; }");
        /// <summary>
        /// These bytes are served as /logo.png with type image/png and are compared byte for byte
        /// after the round trip.
        /// </summary>
        private static readonly byte[] Png = { 137, 80, 78, 71, 13, 10, 26, 10, 0, 0, 0, 13, 255, 0, 1 };

        private static HttpListener listener;
        private static Uri baseUrl;

        private static int FreePort()
        {
            // Binding to port 0 lets the system choose an unused port. The probe is read and
            // stopped so the number can be reused.
            TcpListener probe = new TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            int port = ((IPEndPoint)probe.LocalEndpoint).Port;
            probe.Stop();
            return port;
        }

        [ClassInitialize]
        public static void StartServer(TestContext context)
        {
            baseUrl = new Uri("http://127.0.0.1:" + FreePort() + "/");
            listener = new HttpListener();
            // An HttpListener prefix must end in "/", which the root Uri already does.
            listener.Prefixes.Add(baseUrl.ToString());
            listener.Start();
            // As a background thread it does not keep the test process alive after the run.
            new Thread(Serve) { IsBackground = true }.Start();
        }

        private static void Serve()
        {
            while (listener.IsListening)
            {
                HttpListenerContext ctx;
                // GetContext blocks until a request arrives. Once StopServer closes the listener,
                // the call throws and the loop ends.
                try { ctx = listener.GetContext(); } catch (Exception) { return; }

                byte[] body = null;
                switch (ctx.Request.Url.AbsolutePath)
                {
                    case "/index.html": body = Html; ctx.Response.ContentType = "text/html; charset=utf-8"; break;
                    case "/style.css": body = Css; ctx.Response.ContentType = "text/css; charset=utf-8"; break;
                    case "/logo.png": body = Png; ctx.Response.ContentType = "image/png"; break;
                    // Any other path gets 404 with an empty body, which the missing-page test
                    // depends on.
                    default: ctx.Response.StatusCode = 404; break;
                }
                if (body != null)
                    ctx.Response.OutputStream.Write(body, 0, body.Length);
                ctx.Response.Close();
            }
        }

        [ClassCleanup]
        public static void StopServer()
        {
            listener.Close();
        }

        private static MhtmlDocument LoadPage()
        {
            MhtmlDocument mht = new MhtmlDocument();
            mht.LoadFromUrl(new Uri(baseUrl, "index.html"));
            return mht;
        }

        /// <summary>
        /// Copies the artifact's stream into memory so its content can be compared with the
        /// expected array.
        /// </summary>
        private static byte[] Bytes(ArtifactBase artifact)
        {
            MemoryStream data = new MemoryStream();
            Utilities.CopyStream(artifact.BaseStream, data);
            return data.ToArray();
        }

        [TestMethod]
        public void LoadFromUrlAndSaveToFileKeepsEveryPartsBytes()
        {
            string path = Path.GetTempFileName();
            LoadPage().SaveToFile(path);

            string mhtText = File.ReadAllText(path);
            StringAssert.Contains(mhtText, "multipart/related");
            foreach (byte[] part in new[] { Html, Css, Png })
                StringAssert.Contains(mhtText, Convert.ToBase64String(part, Base64FormattingOptions.InsertLineBreaks));
        }

        [TestMethod]
        public void FileCreationAdapterLoadsSavedFile()
        {
            string path = Path.GetTempFileName();
            LoadPage().SaveToFile(path);

            MhtmlDocument mht = new MhtmlDocument();
            new FileCreationAdapter(path).LoadMhtml(mht);

            // The three artifacts are the page, the stylesheet and the image. Only the image is
            // checked byte for byte in the loop below.
            Assert.AreEqual(3, mht.Artifacts.Count);
            Assert.AreEqual(new Uri(baseUrl, "index.html"), mht.BaseUrl);
            CollectionAssert.AreEqual(Html, Bytes(mht.BaseHtml));
            for (int i = 0; i < mht.Artifacts.Count; i++)
                if (mht.Artifacts[i].ContentType == "image/png")
                    CollectionAssert.AreEqual(Png, Bytes(mht.Artifacts[i]));
        }

        [TestMethod]
        public void ToXmlListsEveryArtifactWithItsBytes()
        {
            XmlDocument xml = new XmlDocument();
            xml.LoadXml(LoadPage().ToXml());

            Assert.AreEqual(3, xml.SelectNodes("/mhtml/artifact").Count);
            // The artifact is picked by its contentType attribute, and its element text holds the
            // stylesheet bytes as base64.
            XmlNode css = xml.SelectSingleNode("/mhtml/artifact[@contentType='text/css']");
            CollectionAssert.AreEqual(Css, Convert.FromBase64String(css.InnerText));
        }

        [TestMethod]
        public void LoadFromUrlOfMissingPageThrowsResourceNotFound()
        {
            MhtmlDocument mht = new MhtmlDocument();
            Assert.ThrowsException<ResourceNotFoundException>(() => mht.LoadFromUrl(new Uri(baseUrl, "missing.html")));
        }

        [TestMethod]
        public void LoadFromUrlWithNoServerThrowsResourceNotFound()
        {
            MhtmlDocument mht = new MhtmlDocument();
            // The probe has already released this port and nothing listens on it, so the
            // connection fails rather than getting a 404.
            Assert.ThrowsException<ResourceNotFoundException>(() => mht.LoadFromUrl(new Uri("http://127.0.0.1:" + FreePort() + "/")));
        }
    }
}
