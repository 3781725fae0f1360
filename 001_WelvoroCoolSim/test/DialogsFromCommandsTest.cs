using System;
using System.Collections.Generic;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Windows.Forms;
using Microsoft.VisualStudio.TestTools.UnitTesting;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.CoolSim.Comms;
using static Welvoro.CoolSim.Test.CoolSimStart;
using static Welvoro.CoolSim.Test.DialogsTest;

namespace Welvoro.CoolSim.Test
{
    /// <summary>More of CoolSim's dialogs, each run from the command that opens it in the program.</summary>
    [TestClass]
    public class DialogsFromCommandsTest
    {
        static IEnumerable<Control> All(Control c) => c.Controls.Cast<Control>().SelectMany(x => new[] { x }.Concat(All(x)));

        /// <summary>A result.zip as the simulation facility hands it back, its report page naming the project.</summary>
        static string ResultZip(string project)
        {
            string dir = Scratch("dialogjobs3");
            using (ZipArchive zip = ZipFile.Open(Path.Combine(dir, "result.zip"), ZipArchiveMode.Create))
            {
                using (var w = new StreamWriter(zip.CreateEntry("data_center_report.html").Open()))
                    w.Write("<html><body><h1>Report of " + project + "</h1></body></html>");
                using (var w = new StreamWriter(zip.CreateEntry("rack_inlet.csv").Open()))
                    w.Write("Rack_0,24.5\n");
            }
            return Path.Combine(dir, "result.zip");
        }

        /// <summary>
        /// File > Export > Integrate Report on a saved project: a report of another project is
        /// refused with the dialog's own message; the project's own report is attached under
        /// "Report", saved into the project, and comes back with it from File > Open Recent.
        /// </summary>
        [TestMethod]
        public void IntegrateReportAttachesTheProjectsOwnReportAndSavesIt()
        {
            CoolSimDoc doc = Room(12, 3, 9);
            doc.ProjectID.Value = "P1";
            var package = (CoolSimPackage)Context.CurrentPackage;
            package.SetAsActivePackage(Context);
            // The report page names the project as the report writes it: "Hall A-1" as "Hall_A_1".
            string own = ResultZip("Hall_A_1"), file = Path.Combine(Path.GetDirectoryName(own), "Hall A-1.csp");
            // File > Save As, the name typed into the file dialog.
            var saveAs = App.GetCommChildren<Welvoro.Comm.Gui.ViewSpecs.MenuItemViewSpec>(true).First(m => m.Name == "SaveAsMenuItem");
            Modal(() => ((ToolStripMenuItem)saveAs.ControlProxy.RawControl).PerformClick(), f =>
            {
                All(f).OfType<ComboBox>().First(c => c.DropDownStyle == ComboBoxStyle.DropDown).Text = file;
                All(f).OfType<Button>().First(b => b.Text.Replace("&", "") == "Save").PerformClick();
            });
            var texts = new List<string>();
            var cmd = (CommandBase)PathComm.FindObject("$(CurrentApplication)/Commands/[0]/CommonCommands/IntegrateReportCommand", Context);
            Action<string> integrate = zip => Modal(() => cmd.Run(App, new CommandEventArgs(cmd.CommandKey, App.GUID, Context, new Dictionary<string, object>(), "", CommandMode.Targeted)), f =>
            {
                Get<TextBox>(f, "txtFilePath").Text = zip;
                texts.AddRange(CloseDialogs(() => Get<Button>(f, "btnIntegrateReport").PerformClick()));
            });
            integrate(ResultZip("Hall_B"));
            StringAssert.Contains(string.Join("\n", texts), "This report belongs to a different project.");
            Assert.IsNull(package.GetChildByName("Report"));
            integrate(own);
            Assert.IsTrue(((BoolComm)package.Remote.GetChildByName("Downloaded From RSF")).Value);
            // The Reports panel is pointed at the attached report page.
            var browser = App.GetCommChildren<Welvoro.Comm.Gui.ViewSpecs.WebBrowserViewSpec>(true).First(w => w.Name == "Reports Browser");
            StringAssert.EndsWith(browser.Address, "/data_center_report.html");

            App.AddToRecentList(Welvoro.CoolSim.Specs.RecentProjectsMenuItemViewSpec.RecentGroup, file, Context);
            var recent = new Welvoro.CoolSim.Specs.RecentProjectsMenuItemViewSpec();
            CloseDialogs(() => recent.Choose(recent.GetEntries(App.Session.CurrentContext).First(), App.Session.CurrentContext));
            for (int i = 0; i < 300 && App.Session.CurrentContext.CurrentPackage.Name != "Hall A-1"; i++)
            {
                Application.DoEvents();
                System.Threading.Thread.Sleep(100);
            }
            var opened = (CoolSimPackage)App.Session.CurrentContext.CurrentPackage;
            Assert.AreNotSame(package, opened);
            var report = (FileGroupingComm)opened.GetChildByName("Report");
            CollectionAssert.AreEquivalent(new[] { "data_center_report.html", "rack_inlet.csv" }, report.GetCommChildren<FileComm>(false).Select(c => c.Name).ToList());
            Assert.IsTrue(opened.ReportOnLoad);
        }

        /// <summary>
        /// A diffuser added from the Duct Designer opens its editor on a double-click: a centre
        /// typed in (Enter) moves the diffuser, a non-number is refused (the box turns pink), and
        /// closing the window while the box still has the focus raises no error.
        /// </summary>
        [TestMethod]
        public void DiffuserEditorMovesTheDiffuserAndClosesByItsWindow()
        {
            CoolSimDoc doc = Room(12, 3, 9);
            NewDuct duct = Add<NewDuct>(doc, Id("Welvoro.CoolSim.Comms.NewDuct"), 6, 6);
            var graphics = App.GetCommChildren<Welvoro.CoolSim.Extensions.CoolSimGraphicsComm>(true).Single();
            graphics.OpenEditor(doc, duct, Context);
            Form designer = Application.OpenForms.Cast<Form>().Single(f => f.Text == "Duct Designer");
            Get<Button>(designer, "buttonAddDiffuser").PerformClick();
            Get<Button>(designer, "buttonApply").PerformClick();
            Diffuser diffuser = doc.GetCommChildren<Diffuser>(true).Single();

            var errors = new List<Exception>();
            System.Threading.ThreadExceptionEventHandler error = (o, e) => errors.Add(e.Exception);
            Application.ThreadException += error;
            try
            {
                graphics.OpenEditor(doc, diffuser, Context);
                Form editor = Application.OpenForms.Cast<Form>().Single(f => f.Text == "Diffuser Editor");
                // The user clicks into a box, types and presses Enter.
                ContainerControl slider = null;
                TextBox box = null;
                Action<string, string> type = (field, text) =>
                {
                    slider = Get<ContainerControl>(editor, field);
                    box = Get<TextBox>(slider, "textBoxValue");
                    slider.ActiveControl = box;
                    box.Text = text;
                    slider.GetType().GetMethod("textBoxValue_KeyPress", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic).Invoke(slider, new object[] { box, new KeyPressEventArgs('\r') });
                };
                type("dimension1DfSlider", "0.3");
                Assert.AreEqual(0.3, diffuser.Size.Y.Value, 1e-6);
                // The centre is measured from the duct's lower side.
                double bottom = duct.Transform.Translation.Y.Value - duct.Size.Y.Value / 2;
                type("center1DfSlider", "0.2");
                Assert.AreEqual(bottom + 0.2, diffuser.Transform.Translation.Y.Value, 1e-6);
                type("center1DfSlider", "abc");
                Assert.AreEqual(System.Drawing.Color.LightPink, box.BackColor);
                Assert.AreEqual(bottom + 0.2, diffuser.Transform.Translation.Y.Value, 1e-6);
                type("center1DfSlider", "0.25");
                editor.Activate();
                box.Focus();
                Application.DoEvents();
                editor.Close();
                Application.DoEvents();
            }
            finally { Application.ThreadException -= error; }
            Assert.AreEqual("", string.Join("\n", errors));
        }

        /// <summary>
        /// Copy Paste on a group of two CRACs and a loose one, X step 1.5: the loose CRAC's copy
        /// is drawn where it was placed, 1.5 m along X.
        /// </summary>
        [TestMethod]
        public void CopyPasteOfAGroupAndALooseObjectDrawsTheLooseCopyInItsPlace()
        {
            CoolSimDoc doc = Room(12, 3, 10);
            Crac a = Add<Crac>(doc, CracId, 3, 3), b = Add<Crac>(doc, CracId, 3, 6), loose = Add<Crac>(doc, CracId, 8, 3);
            EditJobsTest.Select(a, b);
            EditJobsTest.Choose("GroupMenuItem");
            EditJobsTest.Select(a, b, loose);
            var cmd = (CommandBase)PathComm.FindObject("$(CurrentApplication)/Commands/[0]/CommonCommands/OpenCopyPastePanel", Context);
            Modal(() => cmd.Run(App, new CommandEventArgs(cmd.CommandKey, App.GUID, Context, new Dictionary<string, object>(), "", CommandMode.Targeted)), f =>
            {
                Get<TextBox>(f, "xTextBox").Text = "1.5";
                Get<Button>(f, "okButton").PerformClick();
            });
            Crac copy = doc.GetCommChildren<Crac>(true).Single(c => c.Transform.Translation.Z.Value == 3 && c.Transform.Translation.X.Value > 8);
            Assert.AreEqual(9.5, copy.Transform.Translation.X.Value, 1e-6);
            Assert.IsTrue(doc.GraphicsEngine.GetObjectBoundingBox(copy.GUID, out var lo, out var hi), "the copy is not drawn");
            Assert.AreEqual(9.5, (lo.X + hi.X) / 2, 1e-6, "the copy is drawn off its place");
        }

        /// <summary>
        /// Duct Designer: Length 4 typed, then Apply clicked (the box loses the focus to the
        /// button, no Enter): the duct keeps 4.
        /// </summary>
        [TestMethod]
        public void DuctDesignerKeepsALengthTypedAndApplied()
        {
            CoolSimDoc doc = Room(12, 3, 9);
            NewDuct duct = Add<NewDuct>(doc, Id("Welvoro.CoolSim.Comms.NewDuct"), 6, 6);
            Form designer = Editor(doc, duct);
            TextBox box = Get<TextBox>(Get<ContainerControl>(designer, "lengthMDSlider"), "textBoxValue");
            Button apply = Get<Button>(designer, "buttonApply");
            designer.Activate();
            box.Focus();
            box.Text = "4";
            apply.Focus();
            apply.PerformClick();
            Application.DoEvents();
            Assert.AreEqual(4, new[] { duct.Size.X.Value, duct.Size.Y.Value, duct.Size.Z.Value }.Max(), 1e-6);
        }
    }
}
