/*
 * Builds an AutoCool export of a room, a CRAC, a rack row of three racks and a tile row, and
 * serializes it with XmlSerializer into Object.xml in a scratch folder. That folder is zipped into
 * a .cfa package. A new project is then opened, the package is read back by AutoCoolImportCommand
 * and handed to AutoCoolImporter, and the test checks the room, objects and values the model ends
 * up with.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Xml.Serialization;
using Microsoft.VisualStudio.TestTools.UnitTesting;
using Welvoro.CoolSim.Comms;
using Welvoro.CoolSim.Commands;
using Welvoro.CoolSim.Utility;
using static Welvoro.CoolSim.Test.CoolSimStart;

namespace Welvoro.CoolSim.Test
{
    [TestClass]
    public class AutoCoolImportTest
    {
        /// <summary>
        /// An AutoCool (.cfa) package of a room, a CRAC, a rack row and a tile row, read as the
        /// File > Import > From AutoCAD command reads it, becomes the model's room and objects.
        /// </summary>
        [TestMethod]
        public void AutoCoolFileIsImportedIntoTheModel()
        {
            var room = AutoCoolRoom.Instance();
            room.Name = "Hall"; room.BoundsMin = new AutoCoolTripletComm(0, 0, 0); room.BoundsMax = new AutoCoolTripletComm(12, 3, 10); room.SupplyHeight = 0.6;
            var crac = new AutoCoolCRAC { Name = "CRAC-1", CracFlow = FlowType.DownFlow, CracCoolingCapacity = 80000 };
            // The CRAC spans 2.8 − 1 = 1.8 in X and its centre lies at (1 + 2.8) / 2 = 1.9, which
            // the asserts below expect as its size and translation.
            crac.BoundsMin = new AutoCoolTripletComm(1, 0, 1); crac.BoundsMax = new AutoCoolTripletComm(2.8, 1.8, 1.9);
            var row = new AutoCoolRackRow { Name = "Row A", FlowDirection = FlowDirectionType.Positive_Y, HeatLoad = 4000, Racks = new List<CoolSimForAutoCADRack>() };
            row.BoundsMin = new AutoCoolTripletComm(4, 0, 4); row.BoundsMax = new AutoCoolTripletComm(5.8, 2, 5.07);
            for (int i = 0; i < 3; i++)
            {
                // Racks i = 0, 1, 2 carry heat loads 3000, 4000 and 5000 and sit 0.6 wide side by
                // side from X = 4, so the last one ends at 5.8, the row's own BoundsMax X.
                var r = new CoolSimForAutoCADRack { Name = "A-0" + (i + 1), HeatLoad = 3000 + 1000 * i, FlowDirection = FlowDirectionType.Positive_Y };
                r.BoundsMin = new AutoCoolTripletComm(4 + 0.6 * i, 0, 4); r.BoundsMax = new AutoCoolTripletComm(4.6 + 0.6 * i, 2, 5.07);
                row.Racks.Add(r);
            }
            var tiles = new AutoCoolTileRow { Name = "Tiles A", TileCount = 3, PercentOpenArea = 56 };
            tiles.BoundsMin = new AutoCoolTripletComm(4, 0, 3.2); tiles.BoundsMax = new AutoCoolTripletComm(5.8, 0, 3.8);
            var exported = new ExportCollection();
            exported.BaseCommCollection.AddRange(new AutoCoolComm[] { room, crac, row, tiles });

            string dir = Scratch("cfa");
            using (var w = new StreamWriter(Path.Combine(dir, "Object.xml")))
                new XmlSerializer(typeof(ExportCollection)).Serialize(w, exported);
            // The archive is written beside the folder, not inside it, so CreateFromDirectory does
            // not try to pack the archive into itself.
            string cfa = dir + ".cfa";
            ZipFile.CreateFromDirectory(dir, cfa);

            // The project is opened before the import, so this fresh document is the one the
            // import fills and the asserts read.
            CoolSimDoc doc = NewProject();
            ExportCollection read = new AutoCoolImportCommand().ReadAutoCoolXML(cfa, Context);
            new AutoCoolImporter().Upload(read, Context);
            Directory.Delete(dir, true);
            File.Delete(cfa);

            var size = doc.GetRoom().Size;
            // One string compares all three room dimensions at once, so a failure shows the whole
            // size.
            Assert.AreEqual("12 3 10", size.X.Value + " " + size.Y.Value + " " + size.Z.Value);
            Assert.AreEqual(0.6, doc.GetRoom().SupplyPlenumHeight.Value, 1e-9);

            Crac c = doc.GetActiveChildrenUnderRoot<Crac>(Context).Single();
            Assert.AreEqual("CRAC-1", c.Name);
            Assert.AreEqual(80000, c.CoolingCapacity.Value, 1e-9);
            Assert.AreEqual(Crac.FlowType.Downflow, c.Flow);
            Assert.AreEqual(1.8, c.Size.X.Value, 1e-9);
            Assert.AreEqual(1.9, c.Transform.Translation.X.Value, 1e-9);

            RackRow rr = doc.GetActiveChildrenUnderRoot<RackRow>(Context).Single();
            Assert.AreEqual("Row A", rr.Name);
            CollectionAssert.AreEqual(new[] { "A-01 3000", "A-02 4000", "A-03 5000" },
                rr.Racks.OfType<Rack>().Select(r => r.Name + " " + r.HeatLoad.Value).ToArray());

            TileRow tr = doc.GetActiveChildrenUnderRoot<TileRow>(Context).Single();
            Assert.AreEqual("Tiles A", tr.Name);
            // TileCount 3 in the export is expected to become three Tile objects, each with the
            // row's 56 percent open area.
            Assert.AreEqual(3, tr.Tiles.OfType<Tile>().Count());
            Assert.AreEqual(56, tr.Tiles.OfType<Tile>().First().PercentOpenArea.Value, 1e-9);
        }
    }
}
