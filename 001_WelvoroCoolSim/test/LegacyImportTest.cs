using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using Microsoft.VisualStudio.TestTools.UnitTesting;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.CoolSim.Comms;
using Welvoro.CoolSim.Forms.Views;
using Welvoro.CoolSim.Specs;
using static Welvoro.CoolSim.Test.CoolSimStart;

namespace Welvoro.CoolSim.Test
{
    [TestClass]
    public class LegacyImportTest
    {
        static readonly string s_utility = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "..", "011_WelvoroCoolSimUtility"));

        /// <summary>
        /// File > Import > Legacy Project, chosen from the menu of a program that holds the one
        /// project it shows, with the worker's completion coming back through the UI thread's
        /// context as under Application.Run. The file dialog is answered with a copy of the file,
        /// as a user picks it, and the save question with "Don't Save". CoolSimUtility (built
        /// beside this project, found through COOLSIM_RUNNING_EXE_DIRECTORY) converts it; the
        /// import is over when the converted package is current. Returns its name.
        /// </summary>
        static string Import(string file)
        {
            Environment.SetEnvironmentVariable("COOLSIM_RUNNING_EXE_DIRECTORY", Path.Combine(s_utility, "bin", "Debug", "net48"));
            string work = App.GetWorkingDirectory(Context);
            Environment.SetEnvironmentVariable("COOLSIM_WORKAREA", work);
            // The program's start command runs it with the backslash paths mapped (MONO_IOMAP=all).
            Environment.SetEnvironmentVariable("MONO_IOMAP", "all");
            // The legacy reader looks for the CRAC libraries in the working folder.
            Directory.CreateDirectory(Path.Combine(work, "CoolSim_Files", "CoolSim_Lib", "CRAC_Lib", "Liebert"));
            // In a folder of its own: the file dialog opens next on the folder of the file it was given.
            string dir = Scratch("legacy");
            string copy = Path.Combine(dir, Path.GetFileName(dir) + Path.GetExtension(file));
            File.Copy(file, copy);
            NewProject();
            foreach (IPackageComm other in App.GetCommChildren<IPackageComm>(false).Where(p => p != Context.CurrentPackage).ToList())
                other.RemoveFromParent();
            Context.CurrentPackage.SetAsActivePackage(Context);
            SynchronizationContext.SetSynchronizationContext(new WindowsFormsSynchronizationContext());

            var timer = new System.Windows.Forms.Timer { Interval = 300 };
            timer.Tick += (o, e) =>
            {
                foreach (Form f in Application.OpenForms.Cast<Form>().Where(f => f.Modal).ToList())
                {
                    var all = All(f).ToList();
                    var name = all.OfType<ComboBox>().FirstOrDefault(c => c.DropDownStyle == ComboBoxStyle.DropDown);
                    if (name != null) name.Text = copy;
                    all.OfType<Button>().First(b => new[] { "Open", "Don't Save" }.Contains(b.Text.Replace("&", ""))).PerformClick();
                }
            };
            timer.Start();
            string imported = Path.GetFileNameWithoutExtension(copy);
            try
            {
                DialogsTest.Menu("ImportLegacyMenuItem");
                for (int i = 0; i < 600 && App.Session.CurrentContext.CurrentPackage?.Name != imported; i++)
                {
                    Application.DoEvents();
                    Thread.Sleep(100);
                }
            }
            finally { timer.Stop(); timer.Dispose(); }
            Assert.AreEqual(imported, App.Session.CurrentContext.CurrentPackage?.Name, "the converted design did not open");
            var status = DialogsTest.Get<LabelViewSpec>(App.GetCommChildren<CoolSimStatusStripViewSpec>(true).Single(), "m_appStatus");
            Assert.AreEqual("Ready", status.Label);
            return imported;
        }

        static string Design(string name)
        {
            return Path.Combine(s_utility, "test", name);
        }

        /// <summary>
        /// The design PriroLio saved (011's test model) opens with its room, CRAC and rack row.
        /// </summary>
        [TestMethod]
        public void ImportLegacyProjectOpensTheConvertedDesign()
        {
            Import(Design("room.dtc"));

            var doc = (CoolSimDoc)App.Session.CurrentContext.CurrentRootDocument;
            Assert.AreEqual("Room_A", doc.GetRoom().Name);
            Assert.AreEqual(9.144, doc.GetRoom().Size.X.Value, 1e-6);
            Assert.AreEqual(0.6096, doc.GetActiveChildrenUnderRoot<Crac>(Context).Single().Size.X.Value, 1e-6);
            Assert.AreEqual(5, doc.GetActiveChildrenUnderRoot<RackRow>(Context).Single().Racks.OfType<Rack>().Count());
        }

        /// <summary>
        /// View > Model Tree stays open while a design is imported: its poll outlives the old
        /// project and the tree lists the converted design's objects.
        /// </summary>
        [TestMethod]
        public void ModelTreeLeftOpenListsTheImportedDesign()
        {
            NewProject();
            Form tree = DialogsTest.Opened(() => DialogsTest.Menu("ModelTreeMenuItem"));
            try
            {
                Import(Design("objects.dtc"));
                Application.DoEvents();
                var names = DialogsTest.Get<IDictionary>(tree, "m_entries").Values.Cast<OutlineEntry>().Select(e => e.Name).ToList();
                CollectionAssert.IsSubsetOf(new[] { "CRAC_0", "RackRow_0", "Cable_0", "Block_0" }, names);
            }
            finally { tree.Close(); }
        }

        /// <summary>
        /// A file that is not a legacy design ends with the program's own message in Messages.
        /// </summary>
        [TestMethod]
        public void ImportOfAFileThatIsNoDesignEndsWithItsMessage()
        {
            string notes = Path.Combine(Path.GetTempPath(), "notes.txt");
            File.WriteAllText(notes, "not a design");
            string imported = Import(notes);

            Assert.IsTrue(App.GetMessageLibrary().GetCommChildren<IMessageComm>(true)
                .Any(m => m.Description != null && m.Description.Contains("File failed to load.") && m.Description.Contains(imported)), "no \"File failed to load.\" in Messages");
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
