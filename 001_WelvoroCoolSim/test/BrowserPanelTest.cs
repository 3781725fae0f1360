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

        /// <summary>
        /// The Search tab's Find lists the objects whose name holds the text typed.
        /// </summary>
        [TestMethod]
        public void SearchListsTheObjectsFound()
        {
            CoolSimDoc doc = Room(12, 3, 9);
            var crac = Add<Crac>(doc, CracId, 4, 4);
            var search = App.GetCommChildren<Welvoro.CoolSim.Specs.CoolSimSearchViewSpec>(true).Single();
            var box = (System.Windows.Forms.Control)((NodeViewSpec)search["Search Input"]).ControlProxy.RawControl;
            box.Controls.Find("m_searchTxt", true).Single().Text = "crac";
            // the user presses Find
            var find = box.Controls.Find("m_searchBtn", true).Single();
            typeof(System.Windows.Forms.Control).GetMethod("OnClick", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance).Invoke(find, new object[] { System.EventArgs.Empty });
            var table = (TableViewSpec)search["Search Table"];
            Assert.AreEqual(crac.Name, table.GetData(Context).Cast<Welvoro.Comm.Base.IContainerComm>().Single().Name);
        }
    }
}
