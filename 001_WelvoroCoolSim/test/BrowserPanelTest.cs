using System.Collections.Generic;
using System.Linq;
using Microsoft.VisualStudio.TestTools.UnitTesting;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Graphics.Setup;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.CoolSim.Comms;
using static Welvoro.CoolSim.Test.CoolSimStart;

namespace Welvoro.CoolSim.Test
{
    /// <summary>
    /// The Browser panel's Overview tab lists the room and what it holds.
    /// </summary>
    [TestClass]
    public class BrowserPanelTest
    {
        /// <summary>
        /// A CRAC dropped into the room shows under the room in the overview tree, picking its
        /// row selects it, and it leaves the tree when Edit > Delete takes it out.
        /// </summary>
        [TestMethod]
        public void OverviewTreeFollowsTheRoom()
        {
            CoolSimDoc doc = Room(12, 3, 9);
            var graphics = (GraphicsComm)App["GraphicsEngine"];
            graphics.HandleCommandEvent(graphics, new CommandEventArgs("AddNewGraphicsObject", graphics.GUID, Context,
                new Dictionary<string, object> { ["NewFrom"] = "", ["ReferenceTypeId"] = CracId, ["PositionX"] = 3.0, ["PositionY"] = 0.0, ["PositionZ"] = 3.0 }, "", CommandMode.Targeted));
            var crac = doc.GetActiveChildrenUnderRoot<Crac>(Context).Single();

            var tree = App.GetCommChildren<MultiColumnTreeViewSpec>(true).Single(t => t.Name == "Overview Tree");
            var room = tree.GetCommChildren<TreeItemViewSpec>(false).Single();
            Assert.AreEqual(doc.GetRoom().Name, room.Label);
            var item = room.GetCommChildren<TreeItemViewSpec>(false).Single();
            Assert.AreEqual(crac.GUID, item.DataPath);
            var control = (System.Windows.Forms.TreeView)tree.ControlProxy.RawControl;
            var node = control.Nodes[0].Nodes.Cast<System.Windows.Forms.TreeNode>().Single();
            Assert.AreEqual(crac.Name, node.Text);

            // the user picks the CRAC's row, which selects it in the room
            graphics.HandleCommandEvent(graphics, new CommandEventArgs("RequestClearAllSelection", graphics.GUID, Context, new Dictionary<string, object>(), "", CommandMode.Targeted));
            // (the Browser panel starts collapsed: its tree has no window yet)
            _ = control.Handle;
            control.SelectedNode = node;
            Assert.IsTrue(doc.GetIsSelected(crac, "Graphics", Context));
            App.GetCommChildren<MenuItemViewSpec>(true).Single(m => m.Name == "DeleteMenuItem").FireChecked(true);
            room = tree.GetCommChildren<TreeItemViewSpec>(false).Single();
            Assert.AreEqual(0, room.GetCommChildren<TreeItemViewSpec>(false).Count);
        }
    }
}
