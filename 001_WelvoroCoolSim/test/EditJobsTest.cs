using System.Collections.Generic;
using System.Linq;
using Microsoft.VisualStudio.TestTools.UnitTesting;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Graphics.Setup;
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
        public IGeometryComm Drop(string typeId, double x, double z)
        {
            var before = InRoom<IGeometryComm>();
            Send("AddNewGraphicsObject", new Dictionary<string, object> { ["NewFrom"] = "", ["ReferenceTypeId"] = typeId, ["PositionX"] = x, ["PositionY"] = 0.0, ["PositionZ"] = z });
            return InRoom<IGeometryComm>().Except(before).Single();
        }

        public void Select(params IGeometryComm[] objects)
        {
            Send("RequestClearAllSelection", new Dictionary<string, object>());
            foreach (var o in objects)
                Send("RequestAddSelectObject", new Dictionary<string, object> { ["SelectedId"] = o.GUID });
        }

        public List<IGeometryComm> Selected()
        {
            return m_doc.GetSelections("Graphics", Context).Values.SelectMany(l => l.Cast<IGeometryComm>()).ToList();
        }

        static void Choose(string menuItem)
        {
            App.GetCommChildren<MenuItemViewSpec>(true).Single(m => m.Name == menuItem).FireChecked(true);
        }

        public List<T> InRoom<T>() where T : class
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
            Assert.AreEqual(2, InRoom<Crac>().Count);
        }

        [TestMethod]
        public void CopyPaste()
        {
            var crac = Drop(CracId, 3, 3);
            Select(crac);
            Choose("CopyMenuItem");
            Choose("PasteMenuItem");
            // the view answers with the room point under the mouse
            App.GetCommChildren<Welvoro.Comm.Graphics.ViewSpecs.GraphicsViewportViewSpec>(true).First().FireSendMouseInViewerEvent(100, 100, 6, 0, 6, true);
            Assert.AreEqual(2, InRoom<Crac>().Count);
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
    }
}
