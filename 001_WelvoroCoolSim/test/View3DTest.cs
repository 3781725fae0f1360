using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Microsoft.VisualStudio.TestTools.UnitTesting;
using Welvoro.Comm.Base;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Graphics.Setup;
using Welvoro.Comm.Graphics.ViewSpecs;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.CoolSim.Comms;
using Welvoro.Graphics.Base;
using Welvoro.Graphics.Interfaces;
using static Welvoro.CoolSim.Test.CoolSimStart;
using static Welvoro.CoolSim.Test.DialogsTest;

namespace Welvoro.CoolSim.Test
{
    /// <summary>
    /// The Design tab's 3D view in the shown main window, its page played by the stand-in for
    /// WebView2 off Windows: the mouse and keys go in through the web control's own events.
    /// </summary>
    [TestClass]
    public class View3DTest
    {
        const BindingFlags Hidden = BindingFlags.Instance | BindingFlags.NonPublic;
        internal CoolSimDoc m_doc;
        Form m_main;
        Control m_web;

        [TestInitialize]
        public void ShowRoom()
        {
            m_main = (Form)((IViewSpec)App.AppSpec).ControlProxy.RawControl;
            m_main.Show();
            // the window fits the screen, and the screen's pointer is put on its menu bar and the
            // mouse has left every view, so that only the events below move it over the view
            m_main.Bounds = Screen.PrimaryScreen.Bounds;
            Cursor.Position = m_main.PointToScreen(new Point(2, 2));
            foreach (var v in App.GetCommChildren<GraphicsViewportViewSpec>(true).Select(ControlOf).Where(c => c != null))
                Leave(v.Controls.OfType<Microsoft.Web.WebView2.WinForms.WebView2>().Single());
            m_doc = Room(12, 3, 10);
            ((GraphicsComm)App["GraphicsEngine"]).FireSimpleEvent("GraphicsDocumentReady", m_doc.GUID);
            Choose("PerspectiveViewMenuItem");
            m_web = Web;
        }

        [TestCleanup]
        public void HideMain()
        {
            Leave(m_web);
            m_main.Hide();
        }

        internal static void Pump()
        {
            for (int i = 0; i < 5; i++)
            {
                Application.DoEvents();
                System.Threading.Thread.Sleep(10);
            }
        }

        /// <summary>
        /// The design the start makes has its empty room drawn and is not marked changed (so the
        /// title has no "*" and File > New asks nothing).
        /// </summary>
        [TestMethod]
        public void TheStartsDesignHasItsRoomDrawnUnchanged()
        {
            Assert.IsFalse(((CoolSimPackage)First.Parent).IsModified, "marked changed");
            Assert.IsTrue(First.GraphicsEngine.GetObjectBoundingBox(First.GetRoom().GUID, out _, out _), "the room is not drawn");
        }

        /// <summary>The 3D view shown, its control, and the web control in that.</summary>
        static GraphicsViewportViewSpec Viewport => App.GetCommChildren<GraphicsViewportViewSpec>(true).First(v => ControlOf(v)?.Visible == true);
        static Control ControlOf(GraphicsViewportViewSpec v) => (Control)v.ControlProxy?.GetType().GetField("m_container", Hidden).GetValue(v.ControlProxy);
        internal static Control View => ControlOf(Viewport);
        static Control Web => View.Controls.OfType<Microsoft.Web.WebView2.WinForms.WebView2>().Single();

        /// <summary>A mouse event of the web control (Down, Up, Move) at the point.</summary>
        internal static void Mouse(string e, MouseButtons b, Point p)
        {
            typeof(Control).GetMethod("OnMouse" + e, Hidden).Invoke(Web, new object[] { new MouseEventArgs(b, e == "Move" ? 0 : 1, p.X, p.Y, 0) });
        }

        /// <summary>The left button pressed at the point, moved by the step from a to b in that many moves, released.</summary>
        static void Drag(Point from, Point a, Point b, int moves)
        {
            Mouse("Down", MouseButtons.Left, from);
            for (int i = 1; i <= moves; i++)
                Mouse("Move", MouseButtons.Left, new Point(from.X + (b.X - a.X) * i / moves, from.Y + (b.Y - a.Y) * i / moves));
            Mouse("Up", MouseButtons.Left, from + new Size(b.X - a.X, b.Y - a.Y));
            Pump();
        }

        static void Leave(Control web)
        {
            typeof(Control).GetMethod("OnMouseLeave", Hidden).Invoke(web, new object[] { EventArgs.Empty });
        }

        internal static void Click(MouseButtons b, Point p)
        {
            Mouse("Move", MouseButtons.None, p);
            Mouse("Down", b, p);
            Mouse("Up", b, p);
            Pump();
        }

        internal static void Key(Keys keys)
        {
            foreach (string e in new[] { "OnKeyDown", "OnKeyUp" })
                typeof(Control).GetMethod(e, Hidden).Invoke(Web, new object[] { new KeyEventArgs(keys) });
            Pump();
        }

        /// <summary>Where the view shows a room point, by the camera the page reported.</summary>
        internal static Point OnScreen(double x, double y, double z)
        {
            object cam = View.GetType().GetField("cam", Hidden).GetValue(View);
            Assert.IsNotNull(cam, "the page reported no camera");
            var m = (double[])cam.GetType().GetField("ViewProj").GetValue(cam);
            double w = m[3] * x + m[7] * y + m[11] * z + m[15];
            return new Point((int)Math.Round(((m[0] * x + m[4] * y + m[8] * z + m[12]) / w + 1) / 2 * View.ClientSize.Width),
                             (int)Math.Round((1 - (m[1] * x + m[5] * y + m[9] * z + m[13]) / w) / 2 * View.ClientSize.Height));
        }

        /// <summary>The middle of the object's box, on the screen.</summary>
        internal Point Middle(IGeometryComm o)
        {
            Assert.IsTrue(m_doc.GraphicsEngine.GetObjectBoundingBox(o.GUID, out Vec3<double> lo, out Vec3<double> hi), "not in the view");
            return OnScreen((lo.X + hi.X) / 2, (lo.Y + hi.Y) / 2, (lo.Z + hi.Z) / 2);
        }

        List<T> InRoom<T>() where T : class
        {
            return m_doc.GetActiveChildrenUnderRoot<GeometryComm>(Context).OfType<T>().ToList();
        }

        internal static void Choose(string menuItem)
        {
            App.GetCommChildren<MenuItemViewSpec>(true).Single(m => m.Name == menuItem).FireChecked(true);
            Pump();
        }

        /// <summary>A matrix (View or Proj) of the camera the page reported.</summary>
        internal static double[] Camera(string matrix)
        {
            object cam = View.GetType().GetField("cam", Hidden).GetValue(View);
            return (double[])cam.GetType().GetField(matrix).GetValue(cam);
        }

        /// <summary>Holds Ctrl down in the keyboard state Mono's X11 driver keeps, which Control.ModifierKeys reads.</summary>
        internal static void HoldCtrl(bool down)
        {
            object keyboard = typeof(Control).Assembly.GetType("System.Windows.Forms.XplatUIX11")
                .GetField("Keyboard", BindingFlags.Static | BindingFlags.NonPublic | BindingFlags.Public).GetValue(null);
            ((byte[])keyboard.GetType().GetField("key_state_table", Hidden).GetValue(keyboard))[(int)Keys.ControlKey] = (byte)(down ? 0x80 : 0);
        }

        /// <summary>How many pixels of the web control's picture are dark.</summary>
        internal static int DarkPixels(Microsoft.Web.WebView2.WinForms.WebView2 web)
        {
            var png = new System.IO.MemoryStream();
            web.CoreWebView2.CapturePreviewAsync(Microsoft.Web.WebView2.Core.CoreWebView2CapturePreviewImageFormat.Png, png).Wait();
            var shot = new Bitmap(png);
            int n = 0;
            for (int x = 0; x < shot.Width; x++)
                for (int y = 0; y < shot.Height; y++)
                    if (shot.GetPixel(x, y).R < 0x80) n++;
            return n;
        }

        internal static List<string> Tasks()
        {
            var tasks = App.GetCommChildren<Welvoro.CoolSim.Specs.PelneRenCurrentTasksViewSpec>(true).Single();
            tasks.RefreshValues(Context, true);
            return tasks.GetCommChildren<ButtonViewSpec>(false).Select(b => b.Label).ToList();
        }

        /// <summary>Whether the view's picture has a line drawn at (or next to) the room point.</summary>
        static bool Drawn(double x, double y, double z)
        {
            var shot = (Bitmap)((IGraphicsViewControl)View).GetImage();
            Assert.IsNotNull(shot, "no picture of the view");
            Point p = OnScreen(x, y, z);
            for (int dx = -1; dx <= 1; dx++)
                for (int dy = -1; dy <= 1; dy++)
                    if (shot.GetPixel(Math.Max(0, Math.Min(shot.Width - 1, p.X + dx)), Math.Max(0, Math.Min(shot.Height - 1, p.Y + dy))).R < 0x80)
                        return true;
            return false;
        }

        [TestMethod]
        public void RoomOutlineShows()
        {
            Assert.IsTrue(Drawn(0, 0, 10), "the room's near floor corner");
            Assert.IsTrue(Drawn(12, 3, 0), "the room's far top corner");
        }

        /// <summary>
        /// File > New after the view lost the focus to the Design tool bar (as a drag from it
        /// takes it): the new room is drawn.
        /// </summary>
        [TestMethod]
        public void NewAfterTheToolBarTookTheFocusDrawsTheRoom()
        {
            m_main.ActiveControl = m_web;
            m_main.ActiveControl = ((ToolStripItem)DesignToolbarTest.DragButtons[0].ControlProxy.RawControl).Owner;
            FileJobsTest.AnswerDialog(null, () => Menu("NewMenuItem"), "Don't Save");
            var room = ((CoolSimDoc)App.Session.CurrentContext.CurrentRootDocument).GetRoom();
            Assert.IsTrue(Drawn(0, 0, room.Size.Z.Value), "the new room's near floor corner");
        }

        /// <summary>How many pixels of the view's picture are drawn dark within the screen box of the room box.</summary>
        static int DarkPixels(double[] lo, double[] hi)
        {
            var shot = (Bitmap)((IGraphicsViewControl)View).GetImage();
            Assert.IsNotNull(shot, "no picture of the view");
            var corners = Enumerable.Range(0, 8).Select(i => OnScreen((i & 1) == 0 ? lo[0] : hi[0], (i & 2) == 0 ? lo[1] : hi[1], (i & 4) == 0 ? lo[2] : hi[2])).ToList();
            int n = 0;
            for (int x = Math.Max(0, corners.Min(c => c.X)); x <= Math.Min(shot.Width - 1, corners.Max(c => c.X)); x++)
                for (int y = Math.Max(0, corners.Min(c => c.Y)); y <= Math.Min(shot.Height - 1, corners.Max(c => c.Y)); y++)
                    if (shot.GetPixel(x, y).R < 0x80) n++;
            return n;
        }

        /// <summary>A CRAC placed by the drop's command (the catalog being empty) shows its outline.</summary>
        [TestMethod]
        public void PlacedCracAppears()
        {
            double[] lo = { 3.5, 0, 4.5 }, hi = { 4.5, 2, 5.5 };
            int before = DarkPixels(lo, hi);
            var graphics = (GraphicsComm)App["GraphicsEngine"];
            graphics.HandleCommandEvent(graphics, new Welvoro.Comm.Commands.CommandEventArgs("AddNewGraphicsObject", graphics.GUID, Context, new Dictionary<string, object>
                { ["NewFrom"] = "", ["ReferenceTypeId"] = CracId, ["PositionX"] = 4.0, ["PositionY"] = 0.0, ["PositionZ"] = 5.0 }, "", Welvoro.Comm.Commands.CommandMode.Targeted));
            Pump();
            Assert.AreEqual(1, InRoom<Crac>().Count);
            Assert.IsTrue(DarkPixels(lo, hi) > before + 20, "no outline where the CRAC stands");
        }

        /// <summary>A part dragged in over the view: the page says so and the view's cover comes up, and goes once no button is held.</summary>
        [TestMethod]
        public void DragEnteringTheViewCoversItUntilTheButtonIsUp()
        {
            typeof(Control).GetMethod("OnDragEnter", Hidden).Invoke(Web, new object[] { new DragEventArgs(new DataObject("part"), 0, 0, 0, DragDropEffects.Move, DragDropEffects.None) });
            Panel cover = View.Controls.OfType<Panel>().Single();
            Assert.IsTrue(cover.Visible, "no cover");
            for (int i = 0; i < 20 && cover.Visible; i++)
                Pump();
            Assert.IsFalse(cover.Visible, "the cover stays");
        }

        /// <summary>A CRAC of a library dragged from the Library browser lands where it is dropped on the floor; Mono's drag offers the string as "Text" first.</summary>
        [TestMethod]
        public void CracDraggedFromTheLibraryLandsWhereDropped()
        {
            LibraryJobsTest.LibraryWithACrac("View3D_Library", m_doc);
            Drop(Welvoro.CoolSim.Specs.LibraryCatalogReader.Read("View3D_Library", "CRAC", Context).Shown().Single().Guid, OnScreen(8, 0, 6));
            Crac crac = InRoom<Crac>().Single();
            Assert.AreEqual(8, crac.Transform.Translation.X.Value, 0.6);
            Assert.AreEqual(6, crac.Transform.Translation.Z.Value, 0.6);
        }

        /// <summary>The library part dragged from the Library browser and dropped at the point of the view.</summary>
        internal static void Drop(string partGuid, Point at)
        {
            var data = new DataObject();
            foreach (string format in new[] { DataFormats.Text, DataFormats.UnicodeText, typeof(string).FullName })
                data.SetData(format, Welvoro.CoolSim.Forms.Views.LibraryBrowserView.DragPrefix + partGuid);
            DragOnto(View, data, at);
            Pump();
        }

        /// <summary>The data dragged over the view and dropped at the point of it, as the view's panel takes a drop.</summary>
        internal static void DragOnto(Control view, DataObject data, Point at)
        {
            Point p = view.PointToScreen(at);
            foreach (string e in new[] { "OnDragOver", "OnDragDrop" })
                typeof(Control).GetMethod(e, Hidden).Invoke(view.Parent, new object[] { new DragEventArgs(data, 0, p.X, p.Y, DragDropEffects.Move, DragDropEffects.Move) });
        }

        [TestMethod]
        public void LeftClickSelectsAndEmptyFloorClears()
        {
            Crac crac = Add<Crac>(m_doc, CracId, 3, 3);
            Pump();
            Click(MouseButtons.Left, OnScreen(9, 0, 8));
            Assert.IsFalse(Tasks().Any(t => t.Contains(crac.Name)), string.Join(", ", Tasks()));
            Click(MouseButtons.Left, Middle(crac));
            CollectionAssert.Contains(Tasks(), "Edit " + crac.Name, string.Join(", ", Tasks()));
        }

        /// <summary>A selected rack row pressed and dragged with the left button moves on the floor by the floor's step under the mouse, its racks with it.</summary>
        [TestMethod]
        public void SelectedRackRowDraggedMovesOnTheFloorWithItsRacks()
        {
            RackRow row = Add<RackRow>(m_doc, RackRowId, 3, 3);
            Pump();
            var racks = row.Racks.OfType<Rack>().ToDictionary(r => r, r => new[] { r.Transform.Translation.X.Value + 5, r.Transform.Translation.Z.Value + 3 });
            Point from = Middle(racks.Keys.First()), a = OnScreen(3, 0, 3), b = OnScreen(8, 0, 6);
            Click(MouseButtons.Left, from);
            Drag(from, a, b, 4);
            Assert.AreEqual(8, row.Transform.Translation.X.Value, 0.1);
            Assert.AreEqual(6, row.Transform.Translation.Z.Value, 0.1);
            foreach (var rack in racks)
            {
                Assert.AreEqual(rack.Value[0], rack.Key.Transform.Translation.X.Value, 0.1, rack.Key.Name);
                Assert.AreEqual(rack.Value[1], rack.Key.Transform.Translation.Z.Value, 0.1, rack.Key.Name);
            }
        }

        /// <summary>A selected PDU dragged in 10 moves: one Ctrl+Z puts it back where it was, one Ctrl+Y where it was dropped.</summary>
        [TestMethod]
        public void DragIsUndoneAndRedoneInOneStep()
        {
            PDU pdu = Add<PDU>(m_doc, Id("Welvoro.CoolSim.Comms.PDU", "BlockType", "InRoom"), 3, 3);
            Pump();
            Point from = Middle(pdu), a = OnScreen(3, 0, 3), b = OnScreen(8, 0, 6);
            Click(MouseButtons.Left, from);
            Drag(from, a, b, 10);
            Key(Keys.Control | Keys.Z);
            Assert.AreEqual(3, pdu.Transform.Translation.X.Value, 0.1, "Ctrl+Z");
            Key(Keys.Control | Keys.Y);
            Assert.AreEqual(8, pdu.Transform.Translation.X.Value, 0.1, "Ctrl+Y");
        }

        [TestMethod]
        public void RightClickMenuAddsTheCracToTheUserLibrary()
        {
            AddToLibraryTest.WithLibraries(() =>
            {
                Crac crac = Add<Crac>(m_doc, CracId, 3, 3);
                Pump();
                Click(MouseButtons.Right, Middle(crac));
                var item = (ToolStripMenuItem)App.GetCommChildren<MenuItemViewSpec>(true)
                    .Single(m => m.ControlProxy?.RawControl is ToolStripMenuItem i && i.Owner is ContextMenuStrip menu && menu.Visible && i.Text == "Add to Library…").ControlProxy.RawControl;
                var texts = AddToLibraryTest.AddedToLibrary(() => item.PerformClick());
                StringAssert.Contains(string.Join("\n", texts), "Added “DX-40”");
                Assert.AreEqual(1, Welvoro.CoolSim.Specs.LibraryCatalogReader.Read("User_Library", "CRAC", Context).Count);
            });
        }

        [TestMethod]
        public void CopyAndPasteWithTheMouseOverTheFloorAddsACopyThere()
        {
            Crac crac = Add<Crac>(m_doc, CracId, 3, 3);
            // looking down, the point under the mouse has the floor point's x and z at any height
            Choose("TopViewMenuItem");
            Click(MouseButtons.Left, Middle(crac));
            Key(Keys.Control | Keys.C);
            Mouse("Move", MouseButtons.None, OnScreen(8, 0, 6));
            Key(Keys.Control | Keys.V);
            var copy = InRoom<Crac>().Single(c => c != crac);
            Assert.AreEqual(8, copy.Transform.Translation.X.Value, 0.1);
            Assert.AreEqual(6, copy.Transform.Translation.Z.Value, 0.1);
            Assert.AreEqual(crac.Size.X.Value, copy.Size.X.Value, 1e-6);
        }

        [TestMethod]
        public void PasteAfterSplitViewAndBackFromTheMenuAddsAFullSizeCopyUnderTheMouse()
        {
            // the mouse last moved over the view that the menu's split view replaces
            Mouse("Move", MouseButtons.None, OnScreen(1, 0, 9));
            Choose("SplitViewMenuItem");
            Choose("SplitViewMenuItem");
            Pump();
            CopyAndPasteWithTheMouseOverTheFloorAddsACopyThere();
        }

        [TestMethod]
        public void CtrlDragInTheTopViewSelectsTheBoxedCracs()
        {
            Crac first = Add<Crac>(m_doc, CracId, 2, 3);
            Crac second = Add<Crac>(m_doc, CracId, 8, 3);
            Add<Crac>(m_doc, CracId, 8, 8);
            Choose("TopViewMenuItem");
            Point from = OnScreen(0.5, 0, 1), to = OnScreen(11.5, 0, 6);
            HoldCtrl(true);
            try
            {
                Mouse("Move", MouseButtons.None, from);
                Mouse("Down", MouseButtons.Left, from);
                Mouse("Move", MouseButtons.Left, new Point((from.X + to.X) / 2, (from.Y + to.Y) / 2));
                Mouse("Move", MouseButtons.Left, to);
                Modal(() => Mouse("Up", MouseButtons.Left, to), f =>
                    CollectionAssert.AreEquivalent(new[] { first.Name, second.Name }, Get<List<string>>(f, "m_childNodeNames")));
            }
            finally { HoldCtrl(false); }
        }

        [TestMethod]
        public void StandardViewsAndFitChangeTheCamera()
        {
            double[] view = Camera("View");
            Choose("FrontViewMenuItem");
            CollectionAssert.AreNotEqual(view, Camera("View"), "front");
            Add<Crac>(m_doc, CracId, 30, 5);
            Pump();
            double[] proj = Camera("Proj");
            Choose("FitViewMenuItem");
            CollectionAssert.AreNotEqual(proj, Camera("Proj"), "fit");
        }

        [TestMethod]
        public void StatusBarFollowsTheFloorPointUnderTheMouse()
        {
            // the bar is written when the point moves onto other tiles
            Mouse("Move", MouseButtons.None, OnScreen(10, 0, 2));
            Mouse("Move", MouseButtons.None, OnScreen(4, 0, 7));
            Pump();
            var position = (ToolStripItem)App.GetCommChildren<LabelViewSpec>(true).Single(l => l.Name == "Tile Position").ControlProxy.RawControl;
            var numbers = System.Text.RegularExpressions.Regex.Matches(position.Text, @"-?\d+(\.\d+)?").Cast<System.Text.RegularExpressions.Match>().Select(m => double.Parse(m.Value, System.Globalization.CultureInfo.InvariantCulture)).ToList();
            Assert.AreEqual(4, numbers[0], 0.1, position.Text);
            Assert.AreEqual(7, numbers[1], 0.1, position.Text);
        }

        [TestMethod]
        public void SaveImageWritesAPng()
        {
            string file = System.IO.Path.Combine(Scratch("view"), "view.png");
            var save = (ToolStripMenuItem)App.GetCommChildren<MenuItemViewSpec>(true).First(m => m.Name == "SaveViewImageMenuItem").ControlProxy.RawControl;
            Modal(() => save.PerformClick(), f =>
            {
                All(f).OfType<ComboBox>().First(c => c.DropDownStyle == ComboBoxStyle.DropDown).Text = file;
                All(f).OfType<Button>().First(b => b.Text.Replace("&", "") == "Save").PerformClick();
            });
            using (Image saved = Image.FromFile(file))
            {
                Assert.AreEqual(System.Drawing.Imaging.ImageFormat.Png.Guid, saved.RawFormat.Guid);
                Assert.AreEqual(View.ClientSize, saved.Size);
            }
        }

        /// <summary>File > New (not saving the old project) swaps in a new Reports browser, which shows its text too.</summary>
        [TestMethod]
        public void ReportsPageShowsItsTextAfterFileNew()
        {
            var cmdNew = (Welvoro.Comm.Commands.CommandBase)Welvoro.Comm.Atoms.PathComm.FindObject("$(CurrentApplication)/Commands/[0]/CommonCommands/CmdNew", Context);
            Modal(() => cmdNew.Run(App, new Welvoro.Comm.Commands.CommandEventArgs("PostActivate", App, App.Session.CurrentContext, new Dictionary<string, object>())),
                f => All(f).OfType<Button>().First(b => b.Text.Replace("&", "") == "Don't Save").PerformClick());
            ReportsPageShowsItsText();
        }

        [TestMethod]
        public void ReportsPageShowsItsText()
        {
            var browser = App.GetCommChildren<WebBrowserViewSpec>(true).First(w => w.Name == "Reports Browser");
            var web = (Microsoft.Web.WebView2.WinForms.WebView2)browser.ControlProxy.RawControl;
            Control tab = web;
            while (!(tab is TabPage)) tab = tab.Parent;
            var tabs = (TabControl)tab.Parent;
            TabPage design = tabs.SelectedTab;
            tabs.SelectedTab = (TabPage)tab;
            try
            {
                Pump();
                Assert.IsTrue(DarkPixels(web) > 20, "the page is blank");
            }
            finally { tabs.SelectedTab = design; }
        }
    }
}
