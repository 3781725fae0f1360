using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using Microsoft.VisualStudio.TestTools.UnitTesting;
using Welvoro.Comm.Commands;
using Welvoro.CoolSim.Comms;
using Welvoro.CoolSim.Extensions;
using static Welvoro.CoolSim.Test.CoolSimStart;
using static Welvoro.CoolSim.Test.DialogsTest;

namespace Welvoro.CoolSim.Test
{
    /// <summary>
    /// The shipped library's CRACs (written by CoolSimUtility -importcraclib) dropped into a room,
    /// and the start's -plugin option, which is no project to open.
    /// </summary>
    [TestClass]
    public class LibraryCracTest
    {
        [TestMethod]
        public void DroppedLiebertCracsSupplyTheirAirAndUpflowIsUpflow()
        {
            AddToLibraryTest.WithLibraries(() =>
            {
                CoolSimDoc doc = Room(12, 3, 9);
                var graphics = App.GetCommChildren<CoolSimGraphicsComm>(true).Single();
                // the parts as the library's config.ini files them
                string[] filed = System.IO.File.ReadAllLines(System.IO.Path.Combine(Environment.GetEnvironmentVariable("COOLSIM_LIBRARIES"), "CoolSim_Library", "config.ini"));
                double x = 3.0;
                foreach (string model in new[] { "Liebert-Downflow", "Liebert-Upflow" })
                {
                    graphics.HandleCommandEvent(graphics, new CommandEventArgs("AddNewGraphicsObject", graphics.GUID, Context,
                        new Dictionary<string, object> { ["NewFrom"] = "", ["NewGeometryGuid"] = filed.Single(l => l.Contains("= " + model + " - ")).Split('=')[0], ["PositionX"] = x, ["PositionY"] = 0.0, ["PositionZ"] = 4.0 }, "", CommandMode.Targeted));
                    x += 5.0;
                }
                var rows = new List<string>();
                Modal(() => Menu("PreSimulationReportMenuItem"), f =>
                    rows.AddRange(Get<ListView>(f, "reportListView").Items.Cast<ListViewItem>().Select(i => i.Text + " = " + i.SubItems[1].Text)));
                CollectionAssert.Contains(rows, "Number of Upflow CRAC units = 1");
                // 3200 cfm each, as the .def files give
                CollectionAssert.Contains(rows, "Total air supplied from Downflow CRACs = 1.51023 m3/s", string.Join("\n", rows));
                CollectionAssert.Contains(rows, "Total air supplied from Upflow CRACs = 1.51023 m3/s");
            });
        }

        /// <summary>
        /// Started with "-plugin Welvoro.Comm.Develop" (the arguments as CoolSim's application takes
        /// them in), File > Open and File > Open Recent open the project chosen.
        /// </summary>
        [TestMethod]
        public void WithThePluginOptionOpenAndOpenRecentOpenTheProjectChosen()
        {
            var started = new CoolSimApplication { CommandLineArguments = new List<string> { "-plugin", "Welvoro.Comm.Develop" } };
            started.InitializeApplication(started.Session.CurrentContext);
            List<string> args = App.CommandLineArguments;
            // A copy: setting the arguments clears the list in place.
            List<bool> handled = new List<bool>(App.CommandLineArgHandled);
            App.CommandLineArguments = started.CommandLineArguments;
            App.CommandLineArgHandled = started.CommandLineArgHandled;
            try
            {
                new FileJobsTest().OpenFromTheMenuReportsNoError();
                new FileJobsTest().OpenRecentReopensTheSavedProject();
            }
            finally
            {
                App.CommandLineArguments = args;
                App.CommandLineArgHandled = handled;
            }
        }
    }
}
