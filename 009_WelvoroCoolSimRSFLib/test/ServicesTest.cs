/*
 * Checks the client's sign-in, subscription, version and job calls against a local Server started
 * on a free loopback port for each test. Start points the COOLSIM_PLATFORM_URL variable and the
 * library's SOAP endpoint setting at that server. It also gives PlatformDesktop a fresh
 * rejected-file path before Reset, and Stop disposes the server and deletes that file. The tests
 * check both PlatformDesktop's nullable answers and the codes CoolSimRSFInterface returns.
 */
using System;
using System.Configuration;
using System.IO;
using System.Net;
using System.Net.Sockets;
using Microsoft.VisualStudio.TestTools.UnitTesting;
using CoolSimServices;

namespace Welvoro.CoolSimRSFLib.Test
{
    /// <summary>
    /// The sign-in, version and job calls CoolSim makes, against the services' stand-in on
    /// 127.0.0.1, which refuses every account.
    /// </summary>
    [TestClass]
    public class ServicesTest
    {
        private Server m_server;

        [TestInitialize]
        public void Start()
        {
            m_server = new Server(freePort());
            m_server.Start();
            // The addresses the programs take from COOLSIM_PLATFORM_URL and the SOAP endpoint setting.
            Environment.SetEnvironmentVariable("COOLSIM_PLATFORM_URL", m_server.BaseUrl);
            // The settings class is reached by reflection on its full name and its static Default
            // instance; the indexer changes the endpoint value held in memory to the server's base
            // URL plus the PHP path.
            Type settings = typeof(CoolSimRSFInterface).Assembly.GetType("Welvoro.CoolSimRSFLib.Properties.Settings");
            ApplicationSettingsBase values = (ApplicationSettingsBase)settings.GetProperty("Default").GetValue(null);
            values["Welvoro_CoolSimRSFLib_NewCoolSimService_CoolSim"] = m_server.BaseUrl + "/RSFInterface.php";
            // GetTempFileName creates an empty file, so each test starts with its own empty
            // rejected file.
            PlatformDesktop.RejectedFile = Path.GetTempFileName();
            PlatformDesktop.Reset();
        }

        [TestCleanup]
        public void Stop()
        {
            m_server.Dispose();
            File.Delete(PlatformDesktop.RejectedFile);
        }

        [TestMethod]
        public void SignInIsRefusedAsAWrongPassword()
        {
            // The ?? falls back to the SOAP interface only when PlatformDesktop returns null;
            // either path must give WrongPassword.
            int code = PlatformDesktop.Authentication("user", "secret") ?? new CoolSimRSFInterface().Authentication("user", "secret");
            Assert.AreEqual(PlatformDesktop.WrongPassword, code);
            Assert.AreEqual("301", PlatformDesktop.IsUserSubscriber("user", "secret") ?? new CoolSimRSFInterface().IsUserSubscriber("user"));
        }

        [TestMethod]
        public void StoppedServicesAreTakenAsNoAnswer()
        {
            // With the server disposed nothing answers on the port: PlatformDesktop gives null and
            // the SOAP interface its NoAnswer code.
            m_server.Dispose();
            Assert.IsNull(PlatformDesktop.Authentication("user", "secret"));
            Assert.AreEqual(PlatformDesktop.NoAnswer, new CoolSimRSFInterface().Authentication("user", "secret"));
            string url;
            Assert.IsNull(PlatformDesktop.LatestVersion(out url));
        }

        [TestMethod]
        public void VersionCheckIsAnswered()
        {
            string url;
            string latest = PlatformDesktop.LatestVersion(out url);
            Assert.AreEqual("5.4", latest);
            Assert.AreEqual("https://app.thermalruns.example/download/", url);
            // A three-part 5.4.0 compared with the answered 5.4 must not count as newer.
            Assert.IsFalse(PlatformDesktop.IsNewer("5.4.0", latest));
        }

        [TestMethod]
        public void JobUploadIsRefusedWithoutSignIn()
        {
            string id = Guid.NewGuid().ToString();
            string model = Path.GetTempFileName();
            try
            {
                Assert.IsNull(PlatformDesktop.CreateProject("user", "secret", "Room", id));
                Assert.AreEqual(-1, new CoolSimRSFInterface().CreateProject("user", "Room", id));
                Assert.IsNull(PlatformDesktop.StartSimulation("user", "secret", id, new[] { model }, new[] { "model" }));
                // The upload URL carries the user name and the random project id in its query
                // string.
                Assert.AreEqual(-999, new CoolSimRSFInterface().UploadFiles(m_server.BaseUrl + "/view/upload_CS_4_5_Above.php?UserName=user&ProjectId=" + id,
                    new[] { model }, new[] { "model" }, new[] { "application/octet-stream" }, new System.Collections.Specialized.NameValueCollection { { "name", "value" } }));
            }
            finally
            {
                File.Delete(model);
            }
        }

        private static int freePort()
        {
            // Port 0 makes the system pick a free loopback port; the listener is stopped so the
            // server can bind the same number.
            TcpListener probe = new TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            int port = ((IPEndPoint)probe.LocalEndpoint).Port;
            probe.Stop();
            return port;
        }
    }
}
