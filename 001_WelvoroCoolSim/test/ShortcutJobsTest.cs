using System.Linq;
using System.Windows.Forms;
using Microsoft.VisualStudio.TestTools.UnitTesting;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.CoolSim.Comms;
using static Welvoro.CoolSim.Test.CoolSimStart;
using static Welvoro.CoolSim.Test.DialogsTest;
using static Welvoro.CoolSim.Test.View3DTest;

namespace Welvoro.CoolSim.Test
{
    /// <summary>
    /// The keyboard shortcuts the menus and the shortcut list name, typed with the 3D view of the
    /// shown main window clicked (its page played by the WebView2 stand-in), and its tool bar.
    /// </summary>
    [TestClass]
    public class ShortcutJobsTest
    {
        readonly View3DTest m_view = new View3DTest();

        CoolSimDoc Doc => (CoolSimDoc)Context.CurrentDocument;

        [TestInitialize]
        public void ShowRoom()
        {
            m_view.ShowRoom();
            Click(MouseButtons.Left, new System.Drawing.Point(View3DTest.View.Width / 2, View3DTest.View.Height / 2));
        }

        [TestCleanup]
        public void HideMain() => m_view.HideMain();

        [TestMethod]
        public void DeleteAndCtrlDActOnTheSelectedCrac()
        {
            Crac crac = Add<Crac>(Doc, CracId, 3, 3);
            Pump();
            Click(MouseButtons.Left, m_view.Middle(crac));
            Key(Keys.Control | Keys.D);
            Assert.AreEqual(2, Doc.GetCommChildren<Crac>(true).Count, "Ctrl+D");
            Key(Keys.Delete);
            Assert.AreEqual(1, Doc.GetCommChildren<Crac>(true).Count, "Delete");
        }

        /// <summary>A CRAC and a rack row clicked and ctrl-clicked in the view, then grouped with Ctrl+G.</summary>
        Crac GroupCracAndRackRow()
        {
            Crac crac = Add<Crac>(Doc, CracId, 3, 3);
            var row = Add<RackRow>(Doc, RackRowId, 8, 6);
            Pump();
            Click(MouseButtons.Left, m_view.Middle(crac));
            HoldCtrl(true);
            try { Click(MouseButtons.Left, m_view.Middle(row.Racks.GetCommChildren<Rack>(false)[0])); }
            finally { HoldCtrl(false); }
            Key(Keys.Control | Keys.G);
            Assert.AreEqual(1, Doc.GetCommChildren<GeometryGroup>(true).Count(g => g.Name == "Group_0"), "Ctrl+G");
            return crac;
        }

        [TestMethod]
        public void CtrlZAfterCtrlGLeavesTheMembersWhereTheyWere()
        {
            Crac crac = GroupCracAndRackRow();
            Key(Keys.Control | Keys.Z);
            Assert.AreEqual(3, crac.Transform.Translation.X.Value, 1e-6);
            Assert.AreEqual(3, crac.Transform.Translation.Z.Value, 1e-6);
        }

        /// <summary>The group clicked and deleted, then four Ctrl+Z bring it and its members back and undo the Ctrl+G.</summary>
        [TestMethod]
        public void CtrlZOfCtrlGAfterTheGroupIsDeletedAndBroughtBackLeavesTheMembers()
        {
            Click(MouseButtons.Left, m_view.Middle(GroupCracAndRackRow()));
            Key(Keys.Delete);
            for (int i = 0; i < 4; i++)
                Key(Keys.Control | Keys.Z);
            Crac crac = Doc.GetCommChildren<Crac>(true).Single();
            Assert.AreEqual(3, crac.Transform.Translation.X.Value, 1e-6);
            Assert.AreEqual(3, crac.Transform.Translation.Z.Value, 1e-6);
        }

        /// <summary>Nothing is drawn selected after Ctrl+G, so Edit > Delete deletes nothing.</summary>
        [TestMethod]
        public void EditDeleteAfterCtrlGDeletesNothing()
        {
            GroupCracAndRackRow();
            Choose("DeleteMenuItem");
            Assert.AreEqual(1, Doc.GetCommChildren<Crac>(true).Count, "CRAC");
            Assert.AreEqual(1, Doc.GetCommChildren<RackRow>(true).Count, "rack row");
        }

        /// <summary>Ctrl+O opens the Open dialog, Ctrl+N asks to save the changed design, Ctrl+T shows the Model Tree.</summary>
        [TestMethod]
        public void CtrlOCtrlNAndCtrlTOpenTheirWindows()
        {
            Modal(() => Key(Keys.Control | Keys.O), f => Assert.AreEqual("Open Project", f.Text));
            Add<Crac>(Doc, CracId, 3, 3);
            Modal(() => Key(Keys.Control | Keys.N), f =>
            {
                StringAssert.Contains(string.Join("\n", All(f).Select(c => c.Text)), "Save changes");
                All(f).OfType<Button>().First(b => b.Text == "Cancel").PerformClick();
            });
            Form tree = Opened(() => Key(Keys.Control | Keys.T));
            try { Assert.AreEqual("Model Tree", tree.Text); }
            finally { tree.Close(); }
        }

        [TestMethod]
        public void CtrlSSavesTheChangedDesign()
        {
            var package = (CoolSimPackage)Context.CurrentPackage;
            string file = System.IO.Path.Combine(Scratch("shortcuts"), "room.csp");
            package.Save(file);
            // as File > Open leaves a design: its file the one the user chose
            package.LastKnownUserSetFileLocation = file;
            Add<Crac>(Doc, CracId, 3, 3);
            Assert.IsTrue(package.IsModified);
            Key(Keys.Control | Keys.S);
            Assert.IsFalse(package.IsModified, "not saved");
        }

        /// <summary>Ctrl+Shift+S then Ctrl+Shift+B, as the beta trigger's keys are set, turns beta mode on.</summary>
        [TestMethod]
        public void CtrlShiftSThenBTurnsBetaModeOn()
        {
            bool beta = App.IsRunningInBetaMode(Context);
            App.SetIsRunningInBetaMode(false, Context);
            try
            {
                Key(Keys.Control | Keys.Shift | Keys.S);
                Key(Keys.Control | Keys.Shift | Keys.B);
                Assert.IsTrue(App.IsRunningInBetaMode(Context));
            }
            finally { App.SetIsRunningInBetaMode(beta, Context); }
        }

        /// <summary>
        /// The view list on the 3D view's tool bar, its entry clicked where its label shows, switches
        /// the view to Top, as View > Standard Views does, and back to 3D View.
        /// </summary>
        [TestMethod]
        public void ViewListSwitchesToTopAndBack()
        {
            var list = (ToolStripDropDownButton)App.GetCommChildren<ButtonViewSpec>(true)
                .Single(b => b.Name == "View" && ((ToolStripItem)b.ControlProxy.RawControl).Visible).ControlProxy.RawControl;
            double[] perspective = Camera("View");
            Choose("TopViewMenuItem");
            double[] top = Camera("View");
            Choose("PerspectiveViewMenuItem");
            foreach (var (label, camera) in new[] { ("Top", top), ("3D View", perspective) })
            {
                list.ShowDropDown();
                list.PerformClick();
                Pump();
                var item = list.DropDownItems.Cast<ToolStripItem>().Single(i => i.Text == label);
                var at = new MouseEventArgs(MouseButtons.Left, 1, list.DropDown.Width / 2, item.Bounds.Top + item.Height / 2, 0);
                foreach (string e in new[] { "OnMouseMove", "OnMouseDown", "OnMouseUp" })
                    typeof(Control).GetMethod(e, System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic).Invoke(list.DropDown, new object[] { at });
                Pump();
                Assert.AreEqual(label, list.Text);
                CollectionAssert.AreEqual(camera, Camera("View"), label);
            }
        }
    }
}
