using System;
using System.Linq;
using System.Windows.Forms;
using Microsoft.VisualStudio.TestTools.UnitTesting;
using Welvoro.Comm.Base;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.CoolSim.Comms;
using static Welvoro.CoolSim.Test.CoolSimStart;
using static Welvoro.CoolSim.Test.View3DTest;

namespace Welvoro.CoolSim.Test
{
    /// <summary>
    /// The 3D view's right-click menus, a library rack row dropped on it, Smart Measure's picks in
    /// it, and a group opened from the Model Tree, in the shown main window as View3DTest shows it.
    /// </summary>
    [TestClass]
    public class ViewMenusTest
    {
        readonly View3DTest m_view = new View3DTest();

        [TestInitialize]
        public void ShowRoom() => m_view.ShowRoom();

        [TestCleanup]
        public void HideMain() => m_view.HideMain();

        /// <summary>The items of the shown right-click menu that holds an item of this text.</summary>
        static ToolStripItemCollection ShownMenu(string item)
        {
            return App.GetCommChildren<MenuItemViewSpec>(true).Select(m => m.ControlProxy?.RawControl).OfType<ToolStripItem>()
                .Where(i => i.Text == item).Select(i => i.Owner).OfType<ContextMenuStrip>().Last(m => m.Visible).Items;
        }

        static int Messages => App.GetMessageLibrary().GetCommChildren<ICommBase>(true).Count;

        [TestMethod]
        public void RightClickOnTheFloorShowsTheRoomsMenuAndNoMessage()
        {
            int messages = Messages;
            Click(MouseButtons.Right, OnScreen(9, 0, 8));
            var items = ShownMenu("Edit " + m_view.m_doc.GetRoom().Name);
            Assert.IsTrue(items.OfType<ToolStripSeparator>().Any(), "no separator line");
            Assert.AreEqual(messages, Messages, "messages were filed");
        }

        [TestMethod]
        public void RightClickOnACracShowsItsMenuWhoseItemsAct()
        {
            Crac crac = Add<Crac>(m_view.m_doc, CracId, 3, 3);
            Pump();
            Click(MouseButtons.Right, m_view.Middle(crac));
            var items = ShownMenu("Edit " + crac.Name).Cast<ToolStripItem>().ToList();
            Assert.IsFalse(items.Any(i => i is ToolStripMenuItem && i.Text.StartsWith("Separator")), string.Join(", ", items.Select(i => i.Text)));
            var hide = items.OfType<ToolStripMenuItem>().First(i => i.Text.Trim() == "Hide").DropDownItems[0];
            hide.PerformClick();
            Pump();
            Assert.IsFalse(crac.IsGeometryVisible, "Hide left the CRAC shown");
        }

        /// <summary>A rack row put into a library of its own as Add to Library puts it in, and dragged from the Library browser onto the floor.</summary>
        [TestMethod]
        public void RackRowDroppedFromTheLibraryIsDrawnAndClicked()
        {
            var library = App.CreateLibrary("ViewMenus_Library", Scratch("viewmenus"), true, Context);
            RackRow put = Add<RackRow>(m_view.m_doc, RackRowId, 2, 2);
            library.InsertInLibrary("RACK", put, Context);
            library.Publish(Context);
            m_view.m_doc.RemoveObject(put, Context);
            Drop(Welvoro.CoolSim.Specs.LibraryCatalogReader.Read("ViewMenus_Library", "RACK", Context).Shown().Single().Guid, OnScreen(6, 0, 5));
            Rack rack = m_view.m_doc.GetActiveChildrenUnderRoot<GeometryComm>(Context).OfType<RackRow>().Single().Racks.GetCommChildren<Rack>(false)[2];
            Click(MouseButtons.Left, OnScreen(9, 0, 8));
            Click(MouseButtons.Left, m_view.Middle(rack));
            CollectionAssert.Contains(Tasks(), "Edit " + rack.Name, string.Join(", ", Tasks()));
        }

        /// <summary>Both CRACs clicked in the view with Smart Measure open: the gap is drawn in its panel.</summary>
        [TestMethod]
        public void SmartMeasureShowsTheGapBetweenTwoCracsClickedInTheView()
        {
            Crac first = Add<Crac>(m_view.m_doc, CracId, 3, 3);
            Crac second = Add<Crac>(m_view.m_doc, CracId, 8, 3);
            Pump();
            Form tool = DialogsTest.Opened(() => DialogsTest.Menu("SmartMeasureMenuItem"));
            try
            {
                Click(MouseButtons.Left, m_view.Middle(first));
                Click(MouseButtons.Left, m_view.Middle(second));
                Label distance = DialogsTest.Get<Label>(tool, "distanceLabel");
                StringAssert.Matches(distance.Text, new System.Text.RegularExpressions.Regex(@"^\d"));
                var shot = new System.Drawing.Bitmap(distance.Width, distance.Height);
                distance.DrawToBitmap(shot, new System.Drawing.Rectangle(0, 0, shot.Width, shot.Height));
                Assert.IsTrue(Enumerable.Range(0, shot.Width * shot.Height).Count(i => shot.GetPixel(i % shot.Width, i / shot.Width).R < 0x80) > 20, distance.Text + " is not drawn");
            }
            finally { tool.Close(); }
        }

        /// <summary>Two CRACs grouped with Edit > Group; a double click on the group's row in the Model Tree opens the group editor.</summary>
        [TestMethod]
        public void GroupOpensInItsEditorFromTheModelTree()
        {
            Crac first = Add<Crac>(m_view.m_doc, CracId, 3, 3);
            Crac second = Add<Crac>(m_view.m_doc, CracId, 8, 3);
            App.GetCommChildren<Welvoro.CoolSim.Specs.CoolSimGraphicsViewportViewSpec>(true).First().FireSelectMultipleGraphicsObject(new System.Collections.Generic.List<string> { first.GUID, second.GUID }, true);
            DialogsTest.Menu("GroupMenuItem");
            var group = m_view.m_doc.GetCommChildren<GeometryGroup>(true).Single(g => g.Name == "Group_0");
            Form tree = DialogsTest.Opened(() => DialogsTest.Menu("ModelTreeMenuItem"));
            try
            {
                var list = DialogsTest.Get<Welvoro.CoolSim.Forms.Views.OutlineList>(tree, "m_list");
                int row = list.Rows.ToList().FindIndex(r => r.Entry?.Id == group.GUID);
                var at = list.RowBounds(row);
                DialogsTest.Modal(() => typeof(Control).GetMethod("OnMouseDoubleClick", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic)
                    .Invoke(list, new object[] { new MouseEventArgs(MouseButtons.Left, 2, at.X + at.Width / 2, at.Y + at.Height / 2, 0) }),
                    editor => Assert.IsInstanceOfType(editor, typeof(Welvoro.CoolSim.Forms.Views.GroupEditorView)));
            }
            finally { tree.Close(); }
        }
    }
}
