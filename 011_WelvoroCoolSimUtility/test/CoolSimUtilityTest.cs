using System;
using System.Diagnostics;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Xml.Linq;
using Microsoft.VisualStudio.TestTools.UnitTesting;

namespace Welvoro.CoolSimUtility.Test
{
    /// <summary>
    /// Runs CoolSimUtility.exe as CoolSim starts it, on legacy files written here, in a working
    /// area of its own (COOLSIM_WORKAREA). Needs a display (xvfb-run): the legacy reader is
    /// PriroLio's main window.
    /// </summary>
    [TestClass]
    public partial class CoolSimUtilityTest
    {
        private string m_dir;

        [TestInitialize]
        public void Setup()
        {
            m_dir = Path.Combine(Path.GetTempPath(), "csutil_" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(Path.Combine(m_dir, "work"));
        }

        [TestCleanup]
        public void Cleanup()
        {
            try { Directory.Delete(m_dir, true); } catch (IOException) { }
        }

        private string run(params string[] args)
        {
            string exe = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "CoolSimUtility.exe");
            ProcessStartInfo info = new ProcessStartInfo(exe, string.Join(" ", args.Select(a => "\"" + a + "\"")))
            {
                UseShellExecute = false,
                RedirectStandardOutput = true,
                WorkingDirectory = m_dir
            };
            info.EnvironmentVariables["COOLSIM_WORKAREA"] = Path.Combine(m_dir, "work");
            info.EnvironmentVariables["MONO_IOMAP"] = "all";
            using (Process process = Process.Start(info))
            {
                System.Threading.Tasks.Task<string> output = process.StandardOutput.ReadToEndAsync();
                if (!process.WaitForExit(120000))
                {
                    process.Kill();
                    Assert.Fail("CoolSimUtility did not end");
                }
                return output.Result;
            }
        }

        private static void writeLines(string path, params object[] lines)
        {
            Directory.CreateDirectory(Path.GetDirectoryName(path));
            File.WriteAllText(path, string.Join("\r\n", lines) + "\r\n");
        }

        /// <summary>
        /// A design saved by PriroLio (room.dtc beside this assembly): a 30 x 20 x 10 ft room with
        /// a 2 x 4 x 6 ft CRAC, a row of five racks and a row of five perforated tiles.
        /// </summary>
        private string writeModel(string name = "room.dtc")
        {
            // The reader looks for the CRAC libraries in the working folder.
            Directory.CreateDirectory(Path.Combine(m_dir, "work", "CoolSim_Files", "CoolSim_Lib", "CRAC_Lib", "Liebert"));
            string dtc = Path.Combine(m_dir, name);
            File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, name), dtc);
            return dtc;
        }

        /// <summary>
        /// The CoolSimDoc of the package the utility writes for the design.
        /// </summary>
        private XElement import(string dtc)
        {
            string csp = Path.ChangeExtension(dtc, "csp");
            run("-nogui", "-nosplash", "-import", dtc, csp);
            Assert.IsTrue(File.Exists(csp), "no package written");
            using (ZipArchive zip = ZipFile.OpenRead(csp))
            using (Stream package = zip.GetEntry("Package.xml").Open())
                return XDocument.Load(package).Descendants("Comm").First(c => (string)c.Element("Type") == "CoolSimDoc");
        }

        private static double value(XElement comm, params string[] path)
        {
            foreach (string name in path)
                comm = child(comm, name);
            return (double)comm.Element("Value");
        }

        /// <summary>
        /// The named child of a comm in the package's XML.
        /// </summary>
        private static XElement child(XElement comm, string name)
        {
            return comm.Element("Comms").Elements("Comm").First(c => (string)c.Element("Name") == name);
        }

        [TestMethod]
        public void ImportTurnsLegacyModelIntoPackage()
        {
            XElement doc = import(writeModel());
            // The room, its CRAC, rack row and tile row as CoolSim's own objects, sizes in metres.
            XElement room = doc.Element("Comms").Elements("Comm").First(c => (string)c.Element("Type") == "Room");
            Assert.AreEqual("Room_A", (string)room.Element("Name"));
            Assert.AreEqual(9.144, (double)child(child(room, "Size"), "X").Element("Value"), 1e-6);
            XElement crac = child(child(doc, "Crac Container"), "CRAC_A");
            Assert.AreEqual(0.6096, (double)child(child(crac, "Size"), "X").Element("Value"), 1e-6);
            XElement row = child(child(doc, "Rack Container"), "RackRow_A");
            Assert.AreEqual(5, child(row, "Racks").Element("Comms").Elements("Comm").Count());
            XElement tiles = child(child(doc, "Tile Container"), "TileRow_A");
            Assert.AreEqual(5, child(tiles, "Tiles").Element("Comms").Elements("Comm").Count());
        }

        /// <summary>
        /// A design PriroLio saved with a row of 12 kW, 1803 cfm racks, a 1 x 1 ft cable cutout at
        /// (15.75, 4.5) ft, a 2 x 3 x 6 ft block and a 4 x 6 ft baffle (objects.dtc): each keeps its
        /// name and its values, converted from the units the design holds them in.
        /// </summary>
        [TestMethod]
        public void ImportConvertsEachObjectsValuesFromItsUnits()
        {
            XElement doc = import(writeModel("objects.dtc"));
            XElement rack = child(child(child(doc, "Rack Container"), "RackRow_0"), "Racks").Element("Comms").Elements("Comm").First();
            Assert.AreEqual(12000, value(rack, "Heat Load"), 1e-6);
            Assert.AreEqual(1803 * 0.00047194745, value(rack, "Flow Rate"), 1e-6);
            XElement cutout = child(child(doc, "Cable Container"), "Cable_0");
            Assert.AreEqual(0.3048, value(cutout, "Size", "X"), 1e-6);
            Assert.AreEqual(15.75 * 0.3048 + 0.1524, value(cutout, "Transform", "Translation", "X"), 1e-6);
            Assert.AreEqual(4.5 * 0.3048 + 0.1524, value(cutout, "Transform", "Translation", "Z"), 1e-6);
            XElement block = child(child(child(doc, "Block Container"), "Rectangular Blocks"), "Block_0");
            Assert.AreEqual(6 * 0.3048, value(block, "Size", "Y"), 1e-6);
            // The design's one baffle, 10 to 14 ft along X at Z = 12 ft, and no other.
            XElement baffle = child(doc, "Baffle Container").Element("Comms").Elements("Comm").Single(c => (string)c.Element("Type") == "Baffle");
            Assert.AreEqual("Baffle_0", (string)baffle.Element("Name"));
            Assert.AreEqual(4 * 0.3048, value(baffle, "Size", "X"), 1e-6);
            Assert.AreEqual(12 * 0.3048, value(baffle, "Transform", "Translation", "X"), 1e-6);
            Assert.AreEqual(12 * 0.3048, value(baffle, "Transform", "Translation", "Z"), 1e-6);
        }

        [TestMethod]
        public void ImportCracLibraryFillsLibrary()
        {
            string folder = Path.Combine(m_dir, "legacy");
            // A CRAC definition in the 1.005 layout loadCRACLibrary reads.
            writeLines(Path.Combine(folder, "CoolSim_Files", "CoolSim_Lib", "CRAC_Lib", "Liebert", "DS035.def"),
                "DS035", "Downflow", "Test unit", "DS", "Info", "x", 35, "x", "1.005", "x", "x", "x", "x",
                6, 3, 6.5, "x", "x", 0, 0, 0, 0, "false",
                12000, 0, 0, 100, 0, 10, 2, 55, 0, 72, 0,
                0, 12000, 0, 0, 72, 0, 0, 0, 0, 0,
                1, 2, 1.5, 0, 0, 0, 0, 0, 0,
                1, 2, 1.5, 0, 0, 0, 0, 2, 0, -16776961);

            run("-nogui", "-nosplash", "-importcraclib", folder);

            string library = Path.Combine(m_dir, "work", "Libraries");
            string[] parts = Directory.GetFiles(library, "comm.xml", SearchOption.AllDirectories);
            Assert.IsTrue(parts.Any(p => File.ReadAllText(p).Contains("<ModelName>DS035</ModelName>")), "no DS035 in the library");
        }

        [TestMethod]
        public void MissingDtcEndsWithMessage()
        {
            string gds = Path.Combine(m_dir, "lonely.gds");
            File.WriteAllText(gds, "");
            string csp = Path.Combine(m_dir, "lonely.csp");

            string output = run("-nogui", "-nosplash", "-import", gds, csp);

            StringAssert.Contains(output, "File does not exist at the specified path");
        }
    }
}
