using System;
using System.IO;
using System.Linq;
using System.Xml.Linq;
using Microsoft.VisualStudio.TestTools.UnitTesting;

namespace Welvoro.CoolSimUtility.Test
{
    public partial class CoolSimUtilityTest
    {
        /// <summary>
        /// PriroLio's CRAC library (CoolSim_Files beside this assembly) written by -importcraclib,
        /// as the shipped CoolSim_Library's CRACs are: the top-flow Liebert unit is an Upflow unit,
        /// and its .def's status "ON" leaves the unit on (its coil on, so it supplies air).
        /// </summary>
        [TestMethod]
        public void ImportCracLibraryWritesTheUpflowUnitOn()
        {
            run("-nogui", "-nosplash", "-importcraclib", AppDomain.CurrentDomain.BaseDirectory.TrimEnd('/', '\\'));

            string part = Directory.GetFiles(Path.Combine(m_dir, "work", "Libraries"), "comm.xml", SearchOption.AllDirectories)
                .Single(p => File.ReadAllText(p).Contains("<ModelName>Liebert-Upflow</ModelName>"));
            XElement crac = XDocument.Load(part).Root;
            Assert.AreEqual("Upflow", (string)crac.Element("Flow"));
            Assert.AreEqual("True", (string)child(crac, "Coil On").Element("Value"));
        }
    }
}
