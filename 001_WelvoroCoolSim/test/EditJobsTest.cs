using System.Collections.Generic;
using System.Linq;
using Microsoft.VisualStudio.TestTools.UnitTesting;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Graphics.Setup;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.CoolSim.Comms;
using static Welvoro.CoolSim.Test.CoolSimStart;

namespace Welvoro.CoolSim.Test
{
    /// <summary>
    /// The Edit, object and View jobs as a user runs them: objects dropped into the room
    /// (the graphics engine's AddNewGraphicsObject, as a drop from a design button sends it),
    /// picked in the view (RequestSelectObject), and the main menu's items chosen.
    /// </summary>
    [TestClass]
    public class EditJobsTest
    {
        CoolSimDoc m_doc;

        [TestInitialize]
        public void BuildRoom()
        {
            m_doc = Room(12, 3, 10);
        }

        static GraphicsComm Graphics => (GraphicsComm)App["GraphicsEngine"];

        static void Send(string command, Dictionary<string, object> data)
        {
            Graphics.HandleCommandEvent(Graphics, new CommandEventArgs(command, Graphics.GUID, Context, data, "", CommandMode.Targeted));
        }

        /// <summary>An object of the type id dropped into the view at (x, z); the new object ends selected.</summary>
        IGeometryComm Drop(string typeId, double x, double z)
        {
            var before = InRoom<IGeometryComm>();
            Send("AddNewGraphicsObject", new Dictionary<string, object> { ["NewFrom"] = "", ["ReferenceTypeId"] = typeId, ["PositionX"] = x, ["PositionY"] = 0.0, ["PositionZ"] = z });
            return InRoom<IGeometryComm>().Except(before).Single();
        }

        internal static void Select(params IGeometryComm[] objects)
        {
            Send("RequestClearAllSelection", new Dictionary<string, object>());
            foreach (var o in objects)
                Send("RequestAddSelectObject", new Dictionary<string, object> { ["SelectedId"] = o.GUID });
        }

        internal static void Choose(string menuItem)
        {
            App.GetCommChildren<MenuItemViewSpec>(true).Single(m => m.Name == menuItem).FireChecked(true);
        }

        /// <summary>Runs the action, pressing the button of that text in each modal dialog it opens.</summary>
        static void Answer(string button, System.Action action)
        {
            var timer = new System.Windows.Forms.Timer { Interval = 200 };
            timer.Tick += (o, e) =>
            {
                foreach (var form in System.Windows.Forms.Application.OpenForms.Cast<System.Windows.Forms.Form>().Where(f => f.Modal).ToList())
                    Buttons(form).FirstOrDefault(b => b.Text == button)?.PerformClick();
            };
            timer.Start();
            try { action(); }
            finally { timer.Dispose(); }
        }

        static IEnumerable<System.Windows.Forms.Button> Buttons(System.Windows.Forms.Control control)
        {
            foreach (System.Windows.Forms.Control child in control.Controls)
            {
                if (child is System.Windows.Forms.Button b) yield return b;
                foreach (var x in Buttons(child)) yield return x;
            }
        }

        List<T> InRoom<T>() where T : class
        {
            return m_doc.GetActiveChildrenUnderRoot<GeometryComm>(Context).OfType<T>().ToList();
        }

        [TestMethod]
        public void EachKindDroppedIntoTheRoomIsAddedWithItsDefaults()
        {
            var kinds = new Dictionary<string, string>
            {
                ["Welvoro.CoolSim.Comms.Crac"] = CracId,
                ["Welvoro.CoolSim.Comms.RackRow"] = RackRowId,
                ["Welvoro.CoolSim.Comms.TileRow"] = TileRowId,
                ["Welvoro.CoolSim.Comms.SupplementalCooler"] = Id("Welvoro.CoolSim.Comms.SupplementalCooler"),
                ["Welvoro.CoolSim.Comms.PDU"] = Id("Welvoro.CoolSim.Comms.PDU", "BlockType", "InRoom"),
                ["Welvoro.CoolSim.Comms.Baffle"] = Id("Welvoro.CoolSim.Comms.Baffle", "Location", "InRoom"),
                ["Welvoro.CoolSim.Comms.Grill"] = Id("Welvoro.CoolSim.Comms.Grill", "GrillLocation", "Ceiling"),
                ["Welvoro.CoolSim.Comms.Cutout"] = Id("Welvoro.CoolSim.Comms.Cutout"),
                ["Welvoro.CoolSim.Comms.Sensor"] = Id("Welvoro.CoolSim.Comms.Sensor"),
                ["Welvoro.CoolSim.Comms.RectangularBlock"] = Id("Welvoro.CoolSim.Comms.RectangularBlock", "BlockType", "InRoom"),
                ["Welvoro.CoolSim.Comms.CylindricalBlock"] = Id("Welvoro.CoolSim.Comms.CylindricalBlock", "BlockType", "InRoom", "CylinderAxis", "Y"),
                ["Welvoro.CoolSim.Comms.RegularPolygonBlock"] = Id("Welvoro.CoolSim.Comms.RegularPolygonBlock", "BlockType", "InRoom"),
                ["Welvoro.CoolSim.Comms.InletsOutlets"] = Id("Welvoro.CoolSim.Comms.InletsOutlets", "Location", "InRoom"),
                ["Welvoro.CoolSim.Comms.NewDuct"] = Id("Welvoro.CoolSim.Comms.NewDuct"),
                ["Welvoro.CoolSim.Comms.VelocityIO"] = Id("Welvoro.CoolSim.Comms.VelocityIO"),
                ["Welvoro.CoolSim.Comms.Tile"] = Id("Welvoro.CoolSim.Comms.Tile", "Size.X", ".6096", "Size.Z", ".6096"),
            };
            var failed = new List<string>();
            double x = 1;
            foreach (var kind in kinds)
            {
                try
                {
                    var added = Drop(kind.Value, x, 5);
                    if (added.GetType().FullName != kind.Key || !InRoom<IGeometryComm>().Contains(added))
                        failed.Add(kind.Key + ": " + added);
                }
                catch (System.Exception e) { failed.Add(kind.Key + ": " + e); }
                x += 1;
            }
            Assert.AreEqual("", string.Join("\n", failed));
        }

        [TestMethod]
        public void DeleteAndUndo()
        {
            var crac = Drop(CracId, 3, 3);
            Select(crac);
            Choose("DeleteMenuItem");
            Assert.AreEqual(0, InRoom<Crac>().Count, "delete");
            Choose("UndoMenu");
            Assert.AreEqual(1, InRoom<Crac>().Count, "undo");
        }

        [TestMethod]
        public void Duplicate()
        {
            var crac = Drop(CracId, 3, 3);
            Select(crac);
            Choose("DuplicateMenuItem");
            Assert.AreEqual(2, InRoom<Crac>().Count, "crac");
            // a dropped rack row leaves its racks selected: the row is duplicated
            Drop(RackRowId, 6, 6);
            Choose("DuplicateMenuItem");
            Assert.AreEqual(2, InRoom<RackRow>().Count, "rack row");
            Assert.AreEqual(2, InRoom<Crac>().Count, "crac after the row");
        }

        const System.Reflection.BindingFlags Hidden = System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic;

        /// <summary>The 3D view's control, which the messages of the view's page reach.</summary>
        static System.Windows.Forms.Control View
        {
            get
            {
                var proxy = App.GetCommChildren<Welvoro.Comm.Graphics.ViewSpecs.GraphicsViewportViewSpec>(true).First(v => v.ControlProxy != null).ControlProxy;
                return (System.Windows.Forms.Control)proxy.GetType().GetField("m_container", Hidden).GetValue(proxy);
            }
        }

        /// <summary>A message of the 3D view's page, handed to the view control's handler of that kind.</summary>
        static void Page(string handler, Dictionary<string, object> message)
        {
            View.GetType().GetMethod(handler, Hidden).Invoke(View, new object[] { message });
        }

        static void CtrlKeyInView(char key)
        {
            foreach (string e in new[] { "down", "up" })
                Page("OnPageKey", new Dictionary<string, object> { ["e"] = e, ["kc"] = (double)char.ToUpper(key), ["k"] = 2.0, ["key"] = key.ToString() });
        }

        /// <summary>The page's top view camera, which puts the room point (6, 0, 6) under the view's bottom right pixel, and the mouse there.</summary>
        static void MouseInViewOver6And6()
        {
            // The view's page starts with the view's window and reports its own camera first.
            System.IntPtr window = View.Handle;
            // column-major world to clip space: x = (X - 6) / 6 + 1, y = -(Z - 6) / 5 - 1, depth = (50 - Y) / 60
            double[] topView = { 1 / 6.0, 0, 0, 0, 0, 0, -1 / 60.0, 0, 0, -0.2, 0, 0, 0, 0.2, 50 / 60.0, 1 };
            double[] identity = { 1, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1 };
            double width = System.Math.Max(1, View.ClientSize.Width), height = System.Math.Max(1, View.ClientSize.Height);
            var camera = View.GetType().Assembly.GetType("Welvoro.Graphics.Web.ViewCamera");
            View.GetType().GetField("cam", Hidden).SetValue(View, System.Activator.CreateInstance(camera, topView, identity, width, height, true));
            Page("OnPageMouse", new Dictionary<string, object> { ["e"] = "move", ["x"] = width, ["y"] = height });
        }

        /// <summary>A key pressed in the 3D view runs its own shortcut only (Ctrl+T ran every Ctrl+key press shortcut, undo among them).</summary>
        [TestMethod]
        public void KeysInThe3DViewRunTheirOwnShortcut()
        {
            var crac = Drop(CracId, 3, 3);
            Select(crac);
            CtrlKeyInView('t');
            Assert.AreEqual(1, InRoom<Crac>().Count, "Ctrl+T undid the drop");
            // Ctrl+T shows the Model Tree, which goes again.
            foreach (var tree in System.Windows.Forms.Application.OpenForms.OfType<Welvoro.CoolSim.Forms.Views.ModelTreeStructureView>().ToList()) tree.Close();
            CtrlKeyInView('c');
            StringAssert.Contains(System.Windows.Forms.Clipboard.GetText(), crac.GUID, "Ctrl+C");
            CtrlKeyInView('z');
            Assert.AreEqual(0, InRoom<Crac>().Count, "Ctrl+Z");
        }

        /// <summary>A paste lands on the room point under the mouse in the 3D view; with the mouse off the view it is dropped.</summary>
        [TestMethod]
        public void CopyPaste()
        {
            var crac = Drop(CracId, 3, 3);
            Select(crac);
            Choose("CopyMenuItem");
            int messages = App.GetMessageLibrary().GetCommChildren<ICommBase>(true).Count;
            Page("OnPageMouse", new Dictionary<string, object> { ["e"] = "leave", ["x"] = 0.0, ["y"] = 0.0 });
            Choose("PasteMenuItem");
            MouseInViewOver6And6();
            CtrlKeyInView('v');
            var copy = InRoom<Crac>().Single(c => c != crac);
            Assert.AreEqual(6, copy.Transform.Translation.X.Value, 1e-6);
            Assert.AreEqual(6, copy.Transform.Translation.Z.Value, 1e-6);
            Assert.AreEqual(messages, App.GetMessageLibrary().GetCommChildren<ICommBase>(true).Count, "no error message");
        }

        [TestMethod]
        public void GroupUngroup()
        {
            var a = Drop(CracId, 3, 3);
            var b = Drop(CracId, 6, 3);
            Select(a, b);
            Choose("GroupMenuItem");
            var groups = m_doc.GetCommChildren<GeometryGroupContainer>(false).Single();
            Assert.IsTrue(groups.GetCommChildren<GeometryGroup>(false).Single().ContainsItem(b.GUID), "group");
            Select(a);
            Choose("UngroupMenuItem");
            Assert.AreEqual(0, groups.GetCommChildren<GeometryGroup>(false).Count, "ungroup");
        }

        /// <summary>Two groups ungrouped at once (a member of each selected) are both taken apart; Undo brings both back.</summary>
        [TestMethod]
        public void UngroupOfTwoGroupsTakesBothApartAndUndoBringsThemBack()
        {
            var a = Drop(CracId, 3, 3);
            var b = Drop(CracId, 6, 3);
            Select(a, b);
            Choose("GroupMenuItem");
            var c = Drop(CracId, 3, 7);
            var d = Drop(CracId, 6, 7);
            Select(c, d);
            Choose("GroupMenuItem");
            var groups = m_doc.GetCommChildren<GeometryGroupContainer>(false).Single();
            Assert.AreEqual(2, groups.GetCommChildren<GeometryGroup>(false).Count, "group");
            Select(a, c);
            Choose("UngroupMenuItem");
            Assert.AreEqual(0, groups.GetCommChildren<GeometryGroup>(false).Count, "ungroup");
            // one undo step for each group taken apart
            Choose("UndoMenu");
            Choose("UndoMenu");
            Assert.AreEqual(2, groups.GetCommChildren<GeometryGroup>(false).Count, "undo");
        }

        /// <summary>Align (which leaves nothing selected), its undo and redo, then close gaps.</summary>
        [TestMethod]
        public void AlignUndoRedoAndCloseGaps()
        {
            var a = Drop(CracId, 3, 3);
            var b = Drop(CracId, 8, 5);
            System.Func<double> bz = () => b.Transform.Translation.Z.Value;
            Select(a, b);
            // CoolSim's left side is the side of greatest z
            Choose("AlignLeftMenuItem");
            Assert.AreEqual(a.Transform.Translation.Z.Value, bz(), 1e-6, "align");
            Choose("UndoMenu");
            Assert.AreEqual(5, bz(), 1e-6, "undo");
            Choose("RedoMenu");
            Assert.AreEqual(a.Transform.Translation.Z.Value, bz(), 1e-6, "redo");
            Select(a, b);
            Choose("CloseGapsXMenuItem");
            Assert.AreEqual(a.Size.X.Value, b.Transform.Translation.X.Value - a.Transform.Translation.X.Value, 1e-6, "close gaps");
        }

        /// <summary>A dropped CRAC's tasks in the Tasks panel: Edit opens its editor, Remove takes it out of the room.</summary>
        [TestMethod]
        public void TasksPanelEditsAndRemovesTheSelectedObject()
        {
            var crac = Drop(CracId, 3, 3);
            var tasks = App.GetCommChildren<Welvoro.CoolSim.Specs.PelneRenCurrentTasksViewSpec>(true).Single();
            tasks.RefreshValues(Context, true);
            var buttons = tasks.GetCommChildren<ButtonViewSpec>(false);
            buttons.Single(b => b.Label.StartsWith("Edit")).FirePressed(true);
            IViewSpec editors = (IViewSpec)((IViewSpec)((IGuiSpecSystem)App["Dialogs"])[0])["EditorDialogs"];
            var editor = editors.GetCommChildren<EditorViewSpec>(true).Single(e => e.GetGuiAid().GetOriginalObject(Context) == crac);
            editor.CloseOut(Context);
            // the user answers Yes to "Remove "CRAC_0"?"
            Answer("Yes", () => tasks.GetCommChildren<ButtonViewSpec>(false).Single(b => b.Label.StartsWith("Remove")).FirePressed(true));
            Assert.AreEqual(0, InRoom<Crac>().Count);
        }

        /// <summary>The PDU editor's Rotate on a PDU of the plain defaults, whose openings have no size yet.</summary>
        [TestMethod]
        public void PduTurnsClockwise()
        {
            var pdu = Drop(Id("Welvoro.CoolSim.Comms.PDU"), 4, 4);
            double x = pdu.Size.X.Value, z = pdu.Size.Z.Value;
            ((PDU)pdu).RotatePDU(PDU.RotateDirection.Clockwise, Context);
            Assert.AreEqual(z, pdu.Size.X.Value, 1e-6);
            Assert.AreEqual(x, pdu.Size.Z.Value, 1e-6);
        }

        [TestMethod]
        public void PowerViewColoursTheRacks()
        {
            Drop(RackRowId, 4, 4);
            Choose("PowerViewMenuItem");
            Assert.IsTrue(RackRowContainer.IsPowerViewOn(Context), "on");
            // the racks take their colours from the power scale shown
            Assert.IsTrue(RackRowContainer.InDocument(m_doc).ColorsRacks, "colours");
            Choose("PowerViewMenuItem");
            Assert.IsFalse(RackRowContainer.IsPowerViewOn(Context), "off");
        }

        [TestMethod]
        public void StandardViewsTurnTheView()
        {
            var viewport = Welvoro.CoolSim.Actions.ActionPressViewportButton.FindViewport(App);
            Choose("FrontViewMenuItem");
            Assert.AreEqual(Welvoro.Graphics.Interfaces.StandardView.Front, viewport.InitialView, "front");
            Choose("TopViewMenuItem");
            Assert.AreEqual(Welvoro.Graphics.Interfaces.StandardView.Top, viewport.InitialView, "top");
        }

        [TestMethod]
        public void SplitViewShowsTwoViews()
        {
            Choose("SplitViewMenuItem");
            Assert.IsTrue(Welvoro.CoolSim.Actions.ActionToggleSplitView.IsSplit(App), "split");
            Choose("SplitViewMenuItem");
            Assert.IsFalse(Welvoro.CoolSim.Actions.ActionToggleSplitView.IsSplit(App), "one view");
        }

        [TestMethod]
        public void SmartMeasureOpensTheMeasuringTool()
        {
            Choose("SmartMeasureMenuItem");
            var tool = System.Windows.Forms.Application.OpenForms.Cast<System.Windows.Forms.Form>().SingleOrDefault(f => f.Text == "Smart Measure");
            Assert.IsNotNull(tool);
            tool.Close();
        }
    }
}
