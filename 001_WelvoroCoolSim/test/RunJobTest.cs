/*
 * Runs one upload job against a local server and checks how it is refused. Before each test a free
 * loopback port is found, a server is started on it, and the program's platform address
 * (environment variable) and SOAP endpoint setting are pointed at that server; after the test the
 * server is disposed and the variable restored. The test builds a room with a CRAC, gives the
 * package a save location and sign-in preferences, then sends the report and pumps messages until
 * its status leaves Idle. It then checks the login-error status, the sign-in failure text among
 * the shown dialogs, and the generated model file's closing marker.
 */
using System;
using System.Configuration;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Threading;
using System.Windows.Forms;
using Microsoft.VisualStudio.TestTools.UnitTesting;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Containers;
using Welvoro.CoolSim.Comms;
using static Welvoro.CoolSim.Test.CoolSimStart;

namespace Welvoro.CoolSim.Test
{
    /// <summary>
    /// A simulation job sent as the upload dialog's Run sends it (ReportComm.SendToRSF), from
    /// behind the dialog's account check, to the services' stand-in on 127.0.0.1, which refuses
    /// every account.
    /// </summary>
    [TestClass]
    public class RunJobTest
    {
        CoolSimServices.Server m_server;
        string m_platformUrl;

        [TestInitialize]
        public void StartServices()
        {
            // Port 0 makes the system pick a free port; the probe is stopped so the server can
            // bind that same port.
            TcpListener probe = new TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            int port = ((IPEndPoint)probe.LocalEndpoint).Port;
            probe.Stop();
            m_server = new CoolSimServices.Server(port);
            m_server.Start();
            // The addresses the program takes from COOLSIM_PLATFORM_URL and the SOAP endpoint setting.
            m_platformUrl = Environment.GetEnvironmentVariable("COOLSIM_PLATFORM_URL");
            Environment.SetEnvironmentVariable("COOLSIM_PLATFORM_URL", m_server.BaseUrl);
            // The settings class is reached by reflection from the RSF library's assembly, and its
            // Default instance's endpoint entry is overwritten.
            Type settings = typeof(Welvoro.CoolSimRSFLib.CoolSimRSFInterface).Assembly.GetType("Welvoro.CoolSimRSFLib.Properties.Settings");
            ((ApplicationSettingsBase)settings.GetProperty("Default").GetValue(null))["Welvoro_CoolSimRSFLib_NewCoolSimService_CoolSim"] = m_server.BaseUrl + "/RSFInterface.php";
        }

        [TestCleanup]
        public void StopServices()
        {
            m_server.Dispose();
            // If the variable was unset before, m_platformUrl is null and this call removes it
            // again.
            Environment.SetEnvironmentVariable("COOLSIM_PLATFORM_URL", m_platformUrl);
        }

        [TestMethod]
        public void UploadOfAGeneratedModelIsRefusedForWantOfSignIn()
        {
            CoolSimDoc doc = Room(12, 3, 9);
            Add<Crac>(doc, CracId, 3, 3);
            CoolSimPackage package = (CoolSimPackage)Context.CurrentPackage;
            package.SaveNew = false;
            package.LastKnownUserSetFileLocation = Path.Combine(Path.GetTempPath(), "RunJobTest.csp");
            IPreferencesComm prefs = (IPreferencesComm)App["Preferences"];
            prefs.AddPreferenceStringValue("Authentication", "CSF Key 1", "someone", true, Context);
            prefs.AddPreferenceStringValue("Authentication", "CSF Key 2", "secret", true, Context);
            // The worker's results come back through the UI thread's context, as in the program.
            SynchronizationContext.SetSynchronizationContext(new WindowsFormsSynchronizationContext());
            ReportComm report = null;
            var texts = CloseDialogs(() =>
            {
                report = new ReportComm("Room", Context);
                Assert.IsTrue(report.SendToRSF(Context));
                // At most 600 waits of 50 ms, about 30 seconds; DoEvents lets the worker's results
                // posted through the sync context run.
                for (int i = 0; i < 600 && report.Status == ReportComm.JobStatus.Idle; i++)
                {
                    Application.DoEvents();
                    Thread.Sleep(50);
                }
            });
            Assert.AreEqual(ReportComm.JobStatus.LoginError, report.Status);
            Assert.IsTrue(texts.Exists(t => t.Contains("Sign-in to the CoolSim Simulation Facility failed.")), string.Join("\n--\n", texts));
            // The model was generated and written out for the upload.
            string model = ((StringComm)package.Remote.GetChildByName("Generate Model Results")).Value;
            StringAssert.EndsWith(File.ReadAllText(model).TrimEnd(), "#END OF MODEL");
        }
    }
}
