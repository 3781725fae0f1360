using System.Linq;
using Microsoft.VisualStudio.TestTools.UnitTesting;
using Welvoro.CoolSim.Comms;
using Welvoro.Comm.Gui.ViewSpecs;
using static Welvoro.CoolSim.Test.CoolSimStart;

namespace Welvoro.CoolSim.Test
{
    [TestClass]
    public class RoomTest
    {
        /// <summary>
        /// A room with a rack row, a CRAC and a perforated tile row added by their toolbar ids:
        /// each takes its defaults, its place in the room and its parts.
        /// </summary>
        [TestMethod]
        public void RoomWithRackRowCracAndTilesIsBuiltThroughTheComms()
        {
            CoolSimDoc doc = Room(12, 3, 10);
            var row = Add<RackRow>(doc, RackRowId, 4, 2);
            var crac = Add<Crac>(doc, CracId, 10, 2);
            var tiles = Add<TileRow>(doc, TileRowId, 4, 5);

            Assert.AreEqual(5, row.Racks.OfType<Rack>().Count());
            Assert.AreEqual(4, row.Transform.Translation.X.Value, 1e-9);
            Assert.AreEqual(row.Size.Y.Value / 2, row.Transform.Translation.Y.Value, 1e-9);

            Assert.AreEqual(1, crac.Supplies.Count);
            Assert.AreEqual(1, crac.Returns.Count);
            // a downflow unit stands on the floor of the room
            Assert.AreEqual(crac.Size.Y.Value / 2, crac.Transform.Translation.Y.Value, 1e-9);

            var tileList = tiles.Tiles.OfType<Tile>().ToList();
            Assert.IsTrue(tileList.Count > 1);
            Assert.IsTrue(tileList.All(t => t.PercentOpenArea.Value > 0 && t.PercentOpenArea.Value < 100));

            CollectionAssert.AreEquivalent(new object[] { row, crac, tiles },
                doc.GetActiveChildrenUnderRoot<Welvoro.Comm.Graphics.Geometry.GeometryComm>(Context)
                    .Where(g => g is RackRow || g is Crac || g is TileRow).ToList());
        }

        /// <summary>
        /// A rack row dropped from the tool bar: its racks stand on the floor inside a row as high
        /// as they are; its editor's Start (X) typed, OK: the racks' height and place are kept.
        /// </summary>
        [TestMethod]
        public void DroppedRackRowStandsOnTheFloorAndAnApplyKeepsIt()
        {
            CoolSimDoc doc = Room(12, 3, 9);
            var row = Add<RackRow>(doc, RackRowId, 4, 4);
            var rack = row.Racks.OfType<Rack>().First();
            string seen() => $"row {row.Size.Y.Value:0.####} at {row.Transform.Translation.Y.Value:0.####}, rack bottom {rack.Transform.Translation.Y.Value - rack.Size.Y.Value / 2:0.####}";
            Assert.AreEqual("row 2.1336 at 1.0668, rack bottom 0", seen());
            EditorViewSpec editor = EditorUnitsTest.Open(doc, row);
            EditorUnitsTest.Type(editor, "Start Point X", "2.55");
            editor.FireEditorOK(true);
            System.Windows.Forms.Application.DoEvents();
            Assert.AreEqual("row 2.1336 at 1.0668, rack bottom 0", seen());
        }
    }
}
