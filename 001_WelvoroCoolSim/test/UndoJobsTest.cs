using System.Linq;
using System.Windows.Forms;
using Microsoft.VisualStudio.TestTools.UnitTesting;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.CoolSim.Comms;
using static Welvoro.CoolSim.Test.CoolSimStart;
using static Welvoro.CoolSim.Test.View3DTest;

namespace Welvoro.CoolSim.Test
{
    /// <summary>
    /// A rack row deleted in the 3D view of the shown main window, then undone and redone with
    /// the keys (the view clicked) and the Edit menu.
    /// </summary>
    [TestClass]
    public class UndoJobsTest
    {
        readonly View3DTest m_view = new View3DTest();

        [TestInitialize]
        public void ShowRoom()
        {
            m_view.ShowRoom();
            Add<RackRow>(m_view.m_doc, RackRowId, 4, 4);
            Pump();
            Click(MouseButtons.Left, m_view.Middle(Rack()));
            Key(Keys.Delete);
            Assert.AreEqual(0, m_view.m_doc.GetCommChildren<RackRow>(true).Count, "Delete");
            Key(Keys.Control | Keys.Z);
        }

        [TestCleanup]
        public void HideMain() => m_view.HideMain();

        /// <summary>The middle rack of the room's one rack row.</summary>
        Rack Rack() => m_view.m_doc.GetCommChildren<RackRow>(true).Single().Racks.GetCommChildren<Rack>(false)[2];

        [TestMethod]
        public void DeletedRackRowComesBackDrawnWithCtrlZ()
        {
            Click(MouseButtons.Left, OnScreen(9, 0, 8));
            Click(MouseButtons.Left, m_view.Middle(Rack()));
            CollectionAssert.Contains(Tasks(), "Edit " + Rack().Name, string.Join(", ", Tasks()));
        }

        /// <summary>Ctrl+Y deletes the row again, and after Edit > Undo, so does Edit > Redo.</summary>
        [TestMethod]
        public void UndoneDeleteIsRedoneWithCtrlYAndEditRedo()
        {
            string rack = Rack().GUID;
            Key(Keys.Control | Keys.Y);
            Assert.AreEqual(0, m_view.m_doc.GetCommChildren<RackRow>(true).Count, "Ctrl+Y");
            Assert.IsFalse(m_view.m_doc.GraphicsEngine.GetObjectBoundingBox(rack, out _, out _), "Ctrl+Y left the rack drawn");
            Choose("UndoMenu");
            Assert.IsTrue(m_view.m_doc.GraphicsEngine.GetObjectBoundingBox(Rack().GUID, out _, out _), "Edit > Undo left the rack undrawn");
            Assert.IsTrue(App.GetCommChildren<MenuItemViewSpec>(true).Single(m => m.Name == "RedoMenu").AvailableWhen(Context), "Edit > Redo is greyed");
            Choose("RedoMenu");
            Assert.AreEqual(0, m_view.m_doc.GetCommChildren<RackRow>(true).Count, "Edit > Redo");
        }

        /// <summary>
        /// The row restored again after Ctrl+Y, deleted and restored once more: the next Ctrl+Z
        /// undoes the row's add (no steps left for the racks of a row no longer in the design).
        /// </summary>
        [TestMethod]
        public void EachCtrlZUndoesOneStepAfterARestoredRowIsDeletedAgain()
        {
            Key(Keys.Control | Keys.Y);
            Key(Keys.Control | Keys.Z);
            Click(MouseButtons.Left, m_view.Middle(Rack()));
            Key(Keys.Delete);
            Key(Keys.Control | Keys.Z);
            Key(Keys.Control | Keys.Z);
            Assert.AreEqual(0, m_view.m_doc.GetCommChildren<RackRow>(true).Count, "the second Ctrl+Z left the row");
        }
    }
}
