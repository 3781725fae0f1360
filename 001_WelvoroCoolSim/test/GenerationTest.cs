/*
 * Tests that the para, model and energy-para scripts generated for a small room hold the expected
 * lines. BuildRoom runs before each test and builds a 12 by 3 by 9 room with one CRAC, one rack
 * row and one tile row, then sets the CRAC's cooling capacity and the row's heat load. Each test
 * calls a Generate method on the current package, which returns false on failure and writes its
 * text to an out parameter. Lines splits that text, and the test looks for exact lines and checks
 * that the last one is the end marker.
 */
using System.Linq;
using System.Windows.Forms;
using Microsoft.VisualStudio.TestTools.UnitTesting;
using Welvoro.CoolSim.Comms;
using static Welvoro.CoolSim.Test.CoolSimStart;
using static Welvoro.CoolSim.Test.DialogsTest;

namespace Welvoro.CoolSim.Test
{
    /// <summary>
    /// The files a simulation run uploads, written through the RSF rules (Para, Model, EP_Para)
    /// for a room of a CRAC, a rack row and a tile row.
    /// </summary>
    [TestClass]
    public class GenerationTest
    {
        CoolSimDoc m_doc;
        Crac m_crac;
        RackRow m_row;
        TileRow m_tiles;

        [TestInitialize]
        public void BuildRoom()
        {
            m_doc = Room(12, 3, 9);
            m_crac = Add<Crac>(m_doc, CracId, 3, 3);
            m_row = Add<RackRow>(m_doc, RackRowId, 6, 3);
            m_tiles = Add<TileRow>(m_doc, TileRowId, 6, 6);
            m_crac.CoolingCapacity.Value = 70000;
            m_row.HeatLoad.Value = 5000;
            // The rack values are refreshed after the heat load changes; the model and energy-para
            // tests below count five racks at 5000 each.
            m_row.RefreshRackValue(m_doc.GetRoom());
        }

        static CoolSimPackage Package
        {
            get { return (CoolSimPackage)Context.CurrentPackage; }
        }

        static string[] Lines(string text)
        {
            // Dropping carriage returns makes CRLF and LF text split alike, and TrimEnd removes
            // the trailing newline so that Last() is the end marker and not an empty string.
            return text.Replace("\r", "").TrimEnd().Split('\n');
        }

        /// <summary>The lines of the para script, whose generation must succeed.</summary>
        static string[] ParaLines()
        {
            string para;
            Assert.IsTrue(Package.GeneratePara(out para, Context));
            return Lines(para);
        }

        [TestMethod]
        public void ParaHoldsTheRoomsValuesInFeetAndEndLine()
        {
            string para;
            Assert.IsTrue(Package.GeneratePara(out para, Context));
            string[] lines = Lines(para);
            // The room's metre sizes appear in feet (12 m gives 39.370079, 3 m gives 9.84252, 9 m
            // gives 29.527559), and the CRAC's 70000 cooling capacity is written as a negative
            // heat source.
            foreach (string line in new[] { "CS_room_wd = 39.370079", "CS_room_ht = 9.84252", "CS_room_br = 29.527559", "CS_crac_count = 1",
                "CS_crac_name[0] = \"CRAC_0\"", "CS_crac_heat_source[0] = -70000", "CS_rackrow_heat_source[0] = 5000",
                "CS_tilerow_grp_vent_count[0] = " + m_tiles.Tiles.Count })
                CollectionAssert.Contains(lines, line);
            StringAssert.StartsWith(lines.Last(), "#END OF PARA");
        }

        /// <summary>A duct given a diffuser in the Duct Designer is listed with its diffuser.</summary>
        [TestMethod]
        public void ParaListsAnActiveDuctWithItsDiffuser()
        {
            NewDuct duct = Add<NewDuct>(m_doc, Id("Welvoro.CoolSim.Comms.NewDuct"), 6, 6);
            Form designer = Editor(m_doc, duct);
            // Apply commits the added diffuser before the designer is closed, so the para counts
            // one duct with one diffuser.
            Get<Button>(designer, "buttonAddDiffuser").PerformClick();
            Get<Button>(designer, "buttonApply").PerformClick();
            designer.Close();
            string[] lines = ParaLines();
            CollectionAssert.Contains(lines, "CS_new_duct_count = 1");
            CollectionAssert.Contains(lines, "CS_new_duct_diffuser_count = 1");
        }

        /// <summary>
        /// The tile row starts at 18 ft on 2 ft floor tiles, so its first tile lies in column J
        /// and the next in K.
        /// </summary>
        [TestMethod]
        public void ParaLabelsEachTileWithItsOwnColumn()
        {
            string[] lines = ParaLines();
            CollectionAssert.Contains(lines, "CS_tilerow_x[0] = 18");
            CollectionAssert.Contains(lines, "CS_tilerow_col[0][1] = \"J\"");
            CollectionAssert.Contains(lines, "CS_tilerow_col[0][2] = \"K\"");
        }

        [TestMethod]
        public void ModelHoldsTheRoomsObjectsAndEndLine()
        {
            string model;
            Assert.IsTrue(Package.GenerateModel(out model, Context));
            // Lines are trimmed before comparing, so the exact-match checks ignore any leading
            // indentation.
            string[] lines = Lines(model).Select(l => l.Trim()).ToArray();
            CollectionAssert.Contains(lines, "object cabinet \"Room_0\"");
            // The model keeps metres, so the room's far corner is {12.0 3.0 9.0}, not the para's
            // feet.
            Assert.IsTrue(lines.Any(l => l.StartsWith("setval point1 {0 ") && l.Contains("point2 {12.0 3.0 9.0}")));
            CollectionAssert.Contains(lines, "object block \"CRAC_0\"");
            Assert.AreEqual(5, lines.Count(l => l == "heat_input 5000.0"));
            Assert.AreEqual(m_tiles.Tiles.Count, lines.Count(l => l.StartsWith("object resistance \"TileRow_0_")));
            Assert.AreEqual("#END OF MODEL", lines.Last());
        }

        [TestMethod]
        public void EnergyParaHoldsTheCoolingAndHeatLoadsAndEndLine()
        {
            string ep;
            Assert.IsTrue(Package.GenerateEnergyPara(out ep, Context));
            string[] lines = Lines(ep);
            CollectionAssert.Contains(lines, "CS_crac_count = 1");
            // The energy para writes kilowatts: 70000 W gives 70, and five racks of 5000 W give
            // 25.
            CollectionAssert.Contains(lines, "CS_crac_cool_cap[0] = 70");
            // five racks of 5 kW
            CollectionAssert.Contains(lines, "CS_rack_total_heat_load = 25");
            StringAssert.StartsWith(lines.Last(), "#END OF PARA");
        }
    }
}
