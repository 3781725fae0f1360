using System;
using System.Collections.Generic;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Windows.Forms;
using Microsoft.VisualStudio.TestTools.UnitTesting;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Atoms;
using Welvoro.CoolSim.Actions;
using Welvoro.CoolSim.Commands;
using Welvoro.CoolSim.Comms;
using Welvoro.CoolSim.Forms.Views;
using Welvoro.CoolSim.Specs;
using static Welvoro.CoolSim.Test.CoolSimStart;

namespace Welvoro.CoolSim.Test
{
    /// <summary>The File, Import, Export and Help menus' jobs, run through the commands the menus run.</summary>
    [TestClass]
    public class FileJobsTest
    {
        /// <summary>A new project with a room of 8 x 3 x 6 m, made the active one as File > New makes it.</summary>
        static CoolSimDoc NewRoom()
        {
            CoolSimDoc doc = Room(8, 3, 6);
            Context.CurrentPackage.SetAsActivePackage(Context);
            return doc;
        }

        static CommandBase Command(string name)
        {
            return (CommandBase)PathComm.FindObject("$(CurrentApplication)/Commands/[0]/CommonCommands/" + name, Context);
        }

        static CommandEventArgs Args()
        {
            return new CommandEventArgs("PostActivate", App, Context, new Dictionary<string, object>());
        }

        /// <summary>
        /// Runs the action and answers the file or folder dialog it opens as a user does: the
        /// file name typed into its name box (when given), then the first of its Open, Save, OK or
        /// Yes buttons (or of the buttons given, in their order).
        /// </summary>
        internal static void AnswerDialog(string fileName, Action action, params string[] buttons)
        {
            if (buttons.Length == 0) buttons = new[] { "Open", "Save", "OK", "Yes" };
            var timer = new Timer { Interval = 300 };
            timer.Tick += (o, e) =>
            {
                foreach (Form f in Application.OpenForms.Cast<Form>().Where(f => f.Modal).ToList())
                {
                    var all = All(f).ToList();
                    var name = all.OfType<ComboBox>().FirstOrDefault(c => c.DropDownStyle == ComboBoxStyle.DropDown);
                    if (fileName != null && name != null) name.Text = fileName;
                    var ok = buttons.Select(t => all.OfType<Button>().FirstOrDefault(b => b.Text.Replace("&", "") == t)).FirstOrDefault(b => b != null);
                    if (ok != null) ok.PerformClick(); else f.Close();
                }
            };
            timer.Start();
            try { action(); }
            finally { timer.Stop(); timer.Dispose(); }
        }

        /// <summary>
        /// Runs the action with an xdg-open (the desktop's opener) that notes what it is given, and
        /// returns that.
        /// </summary>
        static string WithDesktopOpener(Action action)
        {
            string bin = Scratch("filejobs"), opened = Path.Combine(bin, "opened");
            File.WriteAllText(Path.Combine(bin, "xdg-open"), "#!/bin/sh\necho \"$1\" > " + opened + "\n");
            System.Diagnostics.Process.Start("chmod", "+x " + Path.Combine(bin, "xdg-open")).WaitForExit();
            string path = Environment.GetEnvironmentVariable("PATH");
            Environment.SetEnvironmentVariable("PATH", bin + ":" + path);
            try { action(); }
            finally { Environment.SetEnvironmentVariable("PATH", path); }
            for (int i = 0; i < 50 && !File.Exists(opened); i++) System.Threading.Thread.Sleep(100);
            return File.Exists(opened) ? File.ReadAllText(opened).Trim() : null;
        }

        static IEnumerable<Control> All(Control c)
        {
            foreach (Control child in c.Controls)
            {
                yield return child;
                foreach (var x in All(child)) yield return x;
            }
        }

        /// <summary>
        /// A saved project comes back from File > Open Recent, which lists it first, with its
        /// room and objects, after File > New; a command-line option such as -nosplash is no
        /// project to open.
        /// </summary>
        [TestMethod]
        public void OpenRecentReopensTheSavedProject()
        {
            CoolSimDoc doc = NewRoom();
            Add<Crac>(doc, CracId, 2, 1).Name = "CRAC-R";
            string file = Path.Combine(Scratch("filejobs"), "room.csp");
            ((CoolSimPackage)Context.CurrentPackage).Save(file);
            App.AddToRecentList(RecentProjectsMenuItemViewSpec.RecentGroup, file, Context);
            // From here on as the main window runs them: with the session's context.
            CloseDialogs(() => Command("CmdNew").Run(App, new CommandEventArgs("PostActivate", App, App.Session.CurrentContext, new Dictionary<string, object>())));

            var recent = new RecentProjectsMenuItemViewSpec();
            var entry = recent.GetEntries(App.Session.CurrentContext).First();
            Assert.AreEqual("&1 room.csp", entry.Label);
            CloseDialogs(() => recent.Choose(entry, App.Session.CurrentContext));
            // The open workflow goes on from the window's message loop.
            for (int i = 0; i < 300 && App.Session.CurrentContext.CurrentPackage.Name != "room"; i++)
            {
                Application.DoEvents();
                System.Threading.Thread.Sleep(100);
            }

            // The program goes on with the package the open made active.
            var current = App.Session.CurrentContext;
            Assert.AreEqual("room", current.CurrentPackage.Name);
            var opened = (CoolSimDoc)current.CurrentRootDocument;
            Assert.AreNotSame(doc, opened);
            Assert.AreEqual("CRAC-R", opened.GetActiveChildrenUnderRoot<Crac>(Context).Single().Name);
            Assert.AreEqual(8, opened.GetRoom().Size.X.Value, 1e-9);
        }

        /// <summary>
        /// File > Open from the menu, answered with a saved project and "Don't Save", opens it
        /// with no error reported: "Don't Save" closes the edited project before the open's long
        /// operation refreshes every view.
        /// </summary>
        [TestMethod]
        public void OpenFromTheMenuReportsNoError()
        {
            string file = Path.Combine(Scratch("filejobs"), "opened.csp");
            NewRoom();
            ((CoolSimPackage)Context.CurrentPackage).Save(file);
            // The one project the program holds, edited
            Add<Crac>(NewRoom(), CracId, 2, 1);
            foreach (var other in App.GetCommChildren<Welvoro.Comm.Containers.IPackageComm>(false).Where(p => p != Context.CurrentPackage).ToList())
                other.RemoveFromParent();
            int errors = App.GetMessageLibrary().GetCommChildren<Welvoro.Comm.Extensions.IMessageComm>(true).Count;
            AnswerDialog(file, () =>
            {
                DialogsTest.Menu("OpenProjectMenuItem");
                for (int i = 0; i < 300 && App.Session.CurrentContext.CurrentPackage?.Name != "opened"; i++)
                {
                    Application.DoEvents();
                    System.Threading.Thread.Sleep(100);
                }
            }, "Open", "Don't Save");

            Assert.AreEqual("opened", App.Session.CurrentContext.CurrentPackage?.Name);
            Assert.AreEqual("", string.Join("\n", App.GetMessageLibrary().GetCommChildren<Welvoro.Comm.Extensions.IMessageComm>(true)
                .Skip(errors).Select(m => m.Name + ": " + m.Description + " " + m.DebugInfo)));
        }

        /// <summary>
        /// File > Open Backup Folder makes the Sessions\Backups folder of the working folder and
        /// has the desktop open Sessions (here an xdg-open that notes what it was given).
        /// </summary>
        [TestMethod]
        public void OpenBackupFolderMakesAndOpensTheBackupsFolder()
        {
            string sessions = Path.Combine(App.GetWorkingDirectory(Context), "Sessions");
            if (Directory.Exists(sessions)) Directory.Delete(sessions, true);
            string opened = WithDesktopOpener(() => Command("OpenBackupsCommand").Run(App, Args()));
            Assert.IsTrue(Directory.Exists(Path.Combine(sessions, "Backups")));
            Assert.AreEqual(sessions, opened);
        }

        /// <summary>
        /// An object exported as a .cso package through its Export task (Export dialog, then the
        /// export command) comes back into a room through File > Import > Object.
        /// </summary>
        [TestMethod]
        public void ExportedObjectIsImportedAgain()
        {
            CoolSimDoc doc = NewRoom();
            var crac = Add<Crac>(doc, CracId, 2, 1);
            crac.Name = "CRAC-E";
            string cso = Path.Combine(Scratch("filejobs"), "crac.cso");
            // The Export task of the model tree's and Tasks panel's object menu
            AnswerDialog(cso, () => new ExportGroupCommand { DataPath = crac.GUID }.Run(App, Args()));
            using (ZipArchive zip = ZipFile.OpenRead(cso))
                StringAssert.Contains(new StreamReader(zip.GetEntry("Object.xml").Open()).ReadToEnd(), "CRAC-E");

            CoolSimDoc other = NewRoom();
            AnswerDialog(cso, () => new ImportComponentCommand().Run(App, Args()));
            Assert.AreEqual("CRAC-E", other.GetActiveChildrenUnderRoot<Crac>(Context).Single().Name);
        }

        /// <summary>
        /// The library browser's Export Current Catalog writes the catalog's objects as a CSV file
        /// of their properties, which the desktop then opens.
        /// </summary>
        [TestMethod]
        public void CatalogIsExportedAsCsv()
        {
            var library = App.CreateLibrary("FileJobs_Library", Scratch("filejobs"), true, Context);
            var crac = Add<Crac>(NewRoom(), CracId, 2, 1);
            crac.Name = "CRAC-L";
            library.InsertInLibrary("CRAC", crac, Context);
            var export = new ExportCatalogCommand { LibraryName = "FileJobs_Library", CatalogName = "CRAC" };
            string csv = Path.Combine(Scratch("filejobs"), "ExportCatalog.csv");
            string opened = WithDesktopOpener(() => AnswerDialog(csv, () => export.Run(App, Args())));

            Assert.AreEqual(csv, opened);
            string[] lines = File.ReadAllLines(csv);
            Assert.AreEqual(2, lines.Length);
            StringAssert.Contains(lines[0], "Name");
            StringAssert.Contains(lines[1], "CRAC-L");
        }

        /// <summary>
        /// Export > Model for Airpak writes para.py and the model, Export > Energy Parameters
        /// EP_para.py, into the folder chosen (the project's own folder is offered first).
        /// </summary>
        [TestMethod]
        public void AirpakModelAndEnergyParametersAreWrittenToTheChosenFolder()
        {
            CoolSimDoc doc = NewRoom();
            Add<Crac>(doc, CracId, 2, 1);
            Add<RackRow>(doc, RackRowId, 2, 3);
            string dir = Scratch("filejobs");
            var package = (CoolSimPackage)Context.CurrentPackage;
            package.FileLoadedFrom = Path.Combine(dir, "room.csp");
            AnswerDialog(null, () => Command("ExportForAirpack").Run(App, Args()));
            AnswerDialog(null, () => new ExportEnergyParaCommand().Run(App, Args()));

            StringAssert.Contains(File.ReadAllText(Path.Combine(dir, "para.py")), "#END OF PARA");
            StringAssert.Contains(File.ReadAllText(Path.Combine(dir, "model")), "#END OF MODEL");
            StringAssert.Contains(File.ReadAllText(Path.Combine(dir, "EP_para.py")), "CS_rack_total_heat_load");
        }

        /// <summary>
        /// The "Exported..." message of Export > Model for Airpak, closed with its button, stays
        /// closed when an editor opens next.
        /// </summary>
        [TestMethod]
        public void ClosedExportMessageStaysClosed()
        {
            CoolSimDoc doc = NewRoom();
            Crac crac = Add<Crac>(doc, CracId, 2, 1);
            ((CoolSimPackage)Context.CurrentPackage).FileLoadedFrom = Path.Combine(Scratch("filejobs"), "room.csp");
            var before = Application.OpenForms.Cast<Form>().ToList();
            AnswerDialog(null, () => Command("ExportForAirpack").Run(App, Args()));
            Func<Form> message = () => Application.OpenForms.Cast<Form>().Except(before).FirstOrDefault(f => f.Visible && All(f).Any(c => c.Text.StartsWith("Exported")));
            All(message()).OfType<Button>().First(b => b.Text == "Close").PerformClick();
            App.GetCommChildren<Welvoro.CoolSim.Extensions.CoolSimGraphicsComm>(true).Single().OpenEditor(doc, crac, Context);
            Application.DoEvents();
            Form shown = message();
            foreach (Form f in Application.OpenForms.Cast<Form>().Except(before).ToList()) f.Close();
            Assert.IsNull(shown);
        }

        /// <summary>A project whose downloaded report is one page, data_center_report.html.</summary>
        static CoolSimPackage ProjectWithReport(string dir)
        {
            NewRoom();
            var package = (CoolSimPackage)Context.CurrentPackage;
            package.FileLoadedFrom = Path.Combine(dir, "room.csp");
            string page = Path.Combine(Scratch("filejobs"), "data_center_report.html");
            File.WriteAllText(page, "<html>room report</html>");
            var report = new Welvoro.Comm.AtomLists.FileGroupingComm { Name = "Report" };
            report.Add(new FileComm { Name = "Page", Value = "data_center_report.html", FullPath = page });
            package.Add(report);
            return package;
        }

        /// <summary>
        /// File > Export CoolSim Report packs the downloaded report into the .csr file chosen,
        /// then shows its folder when asked to.
        /// </summary>
        [TestMethod]
        public void ReportIsExportedAsCsr()
        {
            string dir = Scratch("filejobs"), csr = Path.Combine(dir, "room.csr");
            ProjectWithReport(dir);
            string shown = WithDesktopOpener(() => AnswerDialog(csr, () => Command("ExportCSRCommand").Run(App, Args())));

            Assert.AreEqual(dir, shown);
            using (ZipArchive zip = ZipFile.OpenRead(csr))
                Assert.AreEqual("<html>room report</html>", new StreamReader(zip.Entries.Single(e => e.Name == "data_center_report.html").Open()).ReadToEnd());
        }

        /// <summary>
        /// Export > Report copies the downloaded report into a folder named after the project in
        /// the folder chosen, and has the desktop show its page.
        /// </summary>
        [TestMethod]
        public void ReportIsExportedToAFolder()
        {
            string dir = Scratch("filejobs");
            string name = ProjectWithReport(dir).Name;
            string opened = WithDesktopOpener(() => AnswerDialog(null, () => Command("ExportReportCommand").Run(App, Args())));

            string page = Path.Combine(dir, name, "data_center_report.html");
            Assert.AreEqual("<html>room report</html>", File.ReadAllText(page));
            Assert.AreEqual(page, opened);
        }

        /// <summary>Help > Keyboard Shortcuts (Ctrl+H) opens the list, and a second time closes it.</summary>
        [TestMethod]
        public void KeyboardShortcutsOpenAndClose()
        {
            new ActionShowKeyboardShortcuts().Run(App, Args());
            Assert.IsTrue(KeyboardShortcutsView.Current != null && KeyboardShortcutsView.Current.Visible);
            new ActionShowKeyboardShortcuts().Run(App, Args());
            Application.DoEvents();
            Assert.IsNull(KeyboardShortcutsView.Current);
        }

        /// <summary>A link of the Welcome page, clicked, has the desktop's opener open its address.</summary>
        [TestMethod]
        public void WelcomeLinkOpensItsAddress()
        {
            var page = new Welvoro.CoolSim.Forms.WelcomePage(Context);
            var link = All(page.View).OfType<Welvoro.Comm.Gui.UtilityControls.LinkRow>().First();
            var click = typeof(Control).GetMethod("OnClick", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance);
            string opened = WithDesktopOpener(() => CloseDialogs(() => click.Invoke(link, new object[] { EventArgs.Empty })));
            page.View.Dispose();
            Assert.AreEqual("https://product-site.example/training-material/coolsim-quickstart/", opened);
        }
    }
}
