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
        /// A CRAC dropped into the room shows under the room in the overview tree, and leaves it
        /// when Edit > Delete takes it out.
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
            var nodes = ((System.Windows.Forms.TreeView)tree.ControlProxy.RawControl).Nodes;
            Assert.AreEqual(crac.Name, nodes[0].Nodes.Cast<System.Windows.Forms.TreeNode>().Single().Text);

            // the new CRAC is the selection
            App.GetCommChildren<MenuItemViewSpec>(true).Single(m => m.Name == "DeleteMenuItem").FireChecked(true);
            room = tree.GetCommChildren<TreeItemViewSpec>(false).Single();
            Assert.AreEqual(0, room.GetCommChildren<TreeItemViewSpec>(false).Count);
        }
    }
}
