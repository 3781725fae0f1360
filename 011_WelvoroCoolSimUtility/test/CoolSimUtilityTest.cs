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
    public class CoolSimUtilityTest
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
        private string writeModel()
        {
            // The reader looks for the CRAC libraries in the working folder.
            Directory.CreateDirectory(Path.Combine(m_dir, "work", "CoolSim_Files", "CoolSim_Lib", "CRAC_Lib", "Liebert"));
            string dtc = Path.Combine(m_dir, "room.dtc");
            File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "room.dtc"), dtc);
            return dtc;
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
            string dtc = writeModel();
            string csp = Path.Combine(m_dir, "room.csp");

            run("-nogui", "-nosplash", "-import", dtc, csp);

            Assert.IsTrue(File.Exists(csp), "no package written");
            XElement doc;
            using (ZipArchive zip = ZipFile.OpenRead(csp))
            using (Stream package = zip.GetEntry("Package.xml").Open())
                doc = XDocument.Load(package).Descendants("Comm").First(c => (string)c.Element("Type") == "CoolSimDoc");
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
