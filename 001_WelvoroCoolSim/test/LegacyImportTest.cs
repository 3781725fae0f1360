using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Microsoft.VisualStudio.TestTools.UnitTesting;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Gui.Actions;
using Welvoro.CoolSim.Comms;
using static Welvoro.CoolSim.Test.CoolSimStart;

namespace Welvoro.CoolSim.Test
{
    [TestClass]
    public class LegacyImportTest
    {
        /// <summary>
        /// File > Import > Legacy Project: the design PriroLio saved (011's test model) is chosen in
        /// the file dialog, CoolSimUtility (built beside this project, found through
        /// COOLSIM_RUNNING_EXE_DIRECTORY) converts it, and CoolSim opens the result with the
        /// design's room, CRAC and rack row.
        /// </summary>
        [TestMethod]
        public void ImportLegacyProjectOpensTheConvertedDesign()
        {
            string utility = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "..", "011_WelvoroCoolSimUtility"));
            Environment.SetEnvironmentVariable("COOLSIM_RUNNING_EXE_DIRECTORY", Path.Combine(utility, "bin", "Debug", "net48"));
            string work = App.GetWorkingDirectory(Context);
            Environment.SetEnvironmentVariable("COOLSIM_WORKAREA", work);
            // The program's start command runs it with the backslash paths mapped (MONO_IOMAP=all).
            Environment.SetEnvironmentVariable("MONO_IOMAP", "all");
            // The legacy reader looks for the CRAC libraries in the working folder.
            Directory.CreateDirectory(Path.Combine(work, "CoolSim_Files", "CoolSim_Lib", "CRAC_Lib", "Liebert"));
            string dtc = Path.Combine(Path.GetTempPath(), "legacy-" + Guid.NewGuid().ToString("N") + ".dtc");
            File.Copy(Path.Combine(utility, "test", "room.dtc"), dtc);
            NewProject();
            Context.CurrentPackage.SetAsActivePackage(Context);

            // The file dialog is answered with the design, as a user picks it; the question whether
            // to save an earlier test's unsaved project is answered No.
            var timer = new Timer { Interval = 300 };
            timer.Tick += (o, e) =>
            {
                foreach (Form f in Application.OpenForms.Cast<Form>().Where(f => f.Modal).ToList())
                {
                    var all = All(f).ToList();
                    var file = all.OfType<ComboBox>().FirstOrDefault(c => c.DropDownStyle == ComboBoxStyle.DropDown);
                    if (file != null) file.Text = dtc;
                    all.OfType<Button>().First(b => new[] { "Open", "No" }.Contains(b.Text.Replace("&", ""))).PerformClick();
                }
            };
            timer.Start();
            try
            {
                new ActionActivateSpec { TargetPaths = "$(CurrentApplication)/Dialogs/[0]/CommonDialogs/ImportDialog", TriggerCommands = "PostActivate" }
                    .Run(App, new CommandEventArgs("PostActivate", App, Context, new Dictionary<string, object>()));
                string name = Path.GetFileNameWithoutExtension(dtc);
                for (int i = 0; i < 600 && App.Session.CurrentContext.CurrentPackage?.Name != name; i++)
                {
                    Application.DoEvents();
                    System.Threading.Thread.Sleep(100);
                }
            }
            finally { timer.Stop(); timer.Dispose(); }

            var doc = (CoolSimDoc)App.Session.CurrentContext.CurrentRootDocument;
            Assert.AreEqual(Path.GetFileNameWithoutExtension(dtc), App.Session.CurrentContext.CurrentPackage.Name);
            Assert.AreEqual("Room_A", doc.GetRoom().Name);
            Assert.AreEqual(9.144, doc.GetRoom().Size.X.Value, 1e-6);
            Assert.AreEqual(0.6096, doc.GetActiveChildrenUnderRoot<Crac>(Context).Single().Size.X.Value, 1e-6);
            Assert.AreEqual(5, doc.GetActiveChildrenUnderRoot<RackRow>(Context).Single().Racks.OfType<Rack>().Count());
        }

        static IEnumerable<Control> All(Control c)
        {
            foreach (Control child in c.Controls)
            {
                yield return child;
                foreach (var x in All(child)) yield return x;
            }
        }
    }
}
