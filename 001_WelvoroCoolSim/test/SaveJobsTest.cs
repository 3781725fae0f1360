using System.IO;
using System.Linq;
using System.Windows.Forms;
using Microsoft.VisualStudio.TestTools.UnitTesting;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.CoolSim.Comms;
using static Welvoro.CoolSim.Test.CoolSimStart;
using static Welvoro.CoolSim.Test.DialogsTest;
using static Welvoro.CoolSim.Test.View3DTest;

namespace Welvoro.CoolSim.Test
{
    /// <summary>
    /// A design is kept as the user changed it, in the shown main window: saved by File > Save
    /// and Ctrl+S when it has no file yet, and shown as changed after a heat-load import.
    /// </summary>
    [TestClass]
    public class SaveJobsTest
    {
        readonly View3DTest m_view = new View3DTest();

        CoolSimDoc Doc => (CoolSimDoc)App.Session.CurrentContext.CurrentRootDocument;

        CoolSimPackage Package => (CoolSimPackage)App.Session.CurrentContext.CurrentPackage;

        [TestInitialize]
        public void ShowRoom()
        {
            m_view.ShowRoom();
            Package.SetAsActivePackage(Context);
            Click(MouseButtons.Left, new System.Drawing.Point(View3DTest.View.Width / 2, View3DTest.View.Height / 2));
        }

        [TestCleanup]
        public void HideMain() => m_view.HideMain();

        /// <summary>
        /// A design never saved asks for a name on File > Save and is written there; so does the
        /// next one, after File > New, on Ctrl+S (the 3D view clicked).
        /// </summary>
        [TestMethod]
        public void NewDesignIsSavedWithFileSaveAndCtrlS()
        {
            string dir = Scratch("savejobs");
            foreach (var (name, save) in new (string, System.Action)[] { ("menu", () => Menu("SaveMenuItem")), ("keys", () => Key(Keys.Control | Keys.S)) })
            {
                if (name == "keys")
                {
                    Menu("NewMenuItem");
                    Click(MouseButtons.Left, new System.Drawing.Point(View3DTest.View.Width / 2, View3DTest.View.Height / 2));
                }
                Add<Crac>(Doc, CracId, 3, 3);
                Pump();
                string file = Path.Combine(dir, name + ".csp");
                FileJobsTest.AnswerDialog(file, save);
                Assert.IsTrue(File.Exists(file), name + " not written");
                Assert.AreEqual(name, Package.Name);
                Assert.IsFalse(Package.IsModified, name);
            }
        }

        /// <summary>
        /// File > Import > Rack Heat Loads (CSV) marks the design changed: "*" in the title,
        /// File > Save on, and File > New asks to save it (answered Cancel).
        /// </summary>
        [TestMethod]
        public void HeatLoadImportMarksTheDesignChanged()
        {
            var row = Add<RackRow>(Doc, RackRowId, 6, 5);
            Package.Save(Path.Combine(Scratch("savejobs"), "room.csp"));
            string csv = Path.Combine(Scratch("savejobs"), "loads.csv");
            File.WriteAllText(csv, "RackName,HeatLoadKW\n" + row.Name + ",4.5\n");
            FileJobsTest.AnswerDialog(csv, () => Menu("ImportCSVMenuItem"));
            Assert.AreEqual(4500, row.Racks.OfType<Rack>().First().HeatLoad.Value, 1e-6);
            ShownAsChanged();
        }

        /// <summary>The design shows as changed: "*" in the title, File > Save on, and File > New asks to save it (answered Cancel).</summary>
        internal static void ShownAsChanged()
        {
            Pump();
            StringAssert.Contains(((Form)((IViewSpec)App.AppSpec).ControlProxy.RawControl).Text, "* ");
            Assert.IsTrue(((ToolStripMenuItem)App.GetCommChildren<MenuItemViewSpec>(true).First(m => m.Name == "SaveMenuItem").ControlProxy.RawControl).Enabled, "File > Save is off");
            AsksToSave(() => Menu("NewMenuItem"));
        }

        /// <summary>The action asks to save the changed design (answered Cancel).</summary>
        internal static void AsksToSave(System.Action action) => Modal(action, f =>
        {
            StringAssert.Contains(string.Join("\n", All(f).Select(c => c.Text)), "Save changes");
            All(f).OfType<Button>().First(b => b.Text == "Cancel").PerformClick();
        });
    }
}
