/*
 * Each test gets its own local Server on a free loopback port, started before the test and
 * disposed after it, so no state carries over. The tests check how the client reports a refused
 * sign-in, a server that is no longer listening, and an upload sent with the refused session.
 */
using System.Collections;
using System.IO;
using System.Net;
using System.Net.Sockets;
using Microsoft.VisualStudio.TestTools.UnitTesting;
using CoolSimServices;

namespace Welvoro.RSFLib.Test
{
    /// <summary>
    /// The solver service calls PriroLio and CoolSim make, against the services' stand-in on
    /// 127.0.0.1, which refuses every account.
    /// </summary>
    [TestClass]
    public class ServicesTest
    {
        private Server m_server;
        private string m_url;

        [TestInitialize]
        public void Start()
        {
            m_server = new Server(freePort());
            m_server.Start();
            // The address the programs take from RSFLib_URL or the "RSF URL" preference.
            m_url = m_server.BaseUrl + "/fluent/services/MsgApi";
        }

        [TestCleanup]
        public void Stop()
        {
            m_server.Dispose();
        }

        [TestMethod]
        public void SignInIsRefused()
        {
            Assert.AreEqual("loginerror", new FluentRsfInterface().Login("user", "secret", m_url));
        }

        [TestMethod]
        public void StoppedServiceIsAConnectionError()
        {
            // Disposing first leaves nothing listening, so Login reports a connection failure
            // instead of a refusal.
            m_server.Dispose();
            Assert.AreEqual("connectionerror", new FluentRsfInterface().Login("user", "secret", m_url));
        }

        [TestMethod]
        public void JobUploadIsRefusedWithoutSignIn()
        {
            // A fresh directory that ends in the separator, because paths are built by plain
            // concatenation such as directory + "run.jou".
            string directory = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName()) + Path.DirectorySeparatorChar;
            Directory.CreateDirectory(directory);
            try
            {
                File.WriteAllText(directory + "run.jou", "solve\r\nexit\r\n");
                FluentRsfInterface rsf = new FluentRsfInterface();
                string session = rsf.Login("user", "secret", m_url);
                SortedList files = new SortedList { { 0, "run.jou" } };
                // session holds Login's refusal string here. StartSimulation is still expected to
                // give 0, while the direct upload gets the server's NoSession status.
                Assert.AreEqual(0, rsf.StartSimulation(session, "Room", "queue", "run.jou", "fluent", directory, files, "", 4, "3d", ""));
                Assert.AreEqual(SolverService.NoSession, DIME.DoFileUpload(session, 0, directory + "run.jou", m_url));
            }
            finally
            {
                // Runs even when an assertion fails.
                Directory.Delete(directory, true);
            }
        }

        private static int freePort()
        {
            // Port 0 makes the system choose a free port; the listener is stopped so the Server
            // can bind that port.
            TcpListener probe = new TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            int port = ((IPEndPoint)probe.LocalEndpoint).Port;
            probe.Stop();
            return port;
        }
    }
}
