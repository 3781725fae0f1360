using System.IO;
using System.Linq;
using Microsoft.VisualStudio.TestTools.UnitTesting;
using Welvoro.CoolSim.Comms;
using Welvoro.CoolSim.Utility;
using static Welvoro.CoolSim.Test.CoolSimStart;

namespace Welvoro.CoolSim.Test
{
    [TestClass]
    public class HeatLoadImportTest
    {
        /// <summary>
        /// Rack heat loads read from a CSV file set a whole row by its name and one rack by its
        /// own; a line whose heat load is no number changes nothing and is named in the report.
        /// </summary>
        [TestMethod]
        public void HeatLoadsFromCsvAreSetAndAMistakenRowIsReported()
        {
            CoolSimDoc doc = Room(12, 3, 10);
            var rowA = Add<RackRow>(doc, RackRowId, 4, 2);
            var rowB = Add<RackRow>(doc, RackRowId, 4, 6);
            Rack b3 = rowB.Racks.OfType<Rack>().ElementAt(3);
            b3.Name = "B-03";
            Rack b4 = rowB.Racks.OfType<Rack>().ElementAt(4);
            b4.Name = "B-04";
            double b4Before = b4.HeatLoad.Value;

            HeatLoadCsv csv = HeatLoadCsv.Read(new StringReader(
                "RackName,HeatLoadKW\n" + rowA.Name + ",4.5\nB-03,12\nB-04,twelve\n"));
            Assert.AreEqual(2, csv.Loads.Count);
            var report = CloseDialogs(() => new CSVImporter().Upload(csv, Context));

            Assert.IsTrue(rowA.Racks.OfType<Rack>().All(r => r.HeatLoad.Value == 4500));
            Assert.AreEqual(12000, b3.HeatLoad.Value);
            Assert.IsTrue(rowB.IndividualRackSpecification.Value);
            Assert.AreEqual(b4Before, b4.HeatLoad.Value);
            // each rack's airflow follows its heat load at the same temperature rise
            double a0Flow = rowA.Racks.OfType<Rack>().First().FlowRate.Value;
            Assert.AreEqual(12000.0 / 4500.0, b3.FlowRate.Value / a0Flow, 1e-3);

            Assert.AreEqual(1, report.Count);
            StringAssert.Contains(report[0], CSVImporter.Caption);
            StringAssert.Contains(report[0], "Could not read (1): line 4, B-04");
        }
    }
}
