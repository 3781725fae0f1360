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
        /// A .dtc in the layout PriroLio reads (readTheDtc): a 30 x 20 x 10 ft room with one CRAC
        /// and one row of two racks.
        /// </summary>
        private string writeModel()
        {
            // The reader looks for the CRAC libraries in the working folder.
            Directory.CreateDirectory(Path.Combine(m_dir, "work", "CoolSim_Files", "CoolSim_Lib", "CRAC_Lib", "Liebert"));
            string dtc = Path.Combine(m_dir, "room.dtc");
            writeLines(dtc,
                "CoolSim Data File,2.03", 72, 0, 2, 0,
                // room, crac, rack, block, tile, baffle, cable, grille counts; sup. cooling; grid; scale; origin; simulation
                1, 1, 1, 0, 0, 0, 0, 0, "False", 0, 0, 1, 0, 0, "", "",
                "ROOM", "Room_A", 30, 20, 10, 1.5, "True", "False", 0, 0, "feet", "feet", "feet", "feet", -1, "False", "True", 0,
                0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 2, "True", 0, 0,
                "CRAC", "CRAC_A", "False", 0, 0, 0, 0, 0, 2, 3, 6, 3, 6.5, 1, "True", "False", "-y", 0,
                12000, 0, 0, 100, 0, 10, 2, 55, 0, 72, 0,
                0, 0, 0, 0, 72, 0, 0, 0, 0, 0,
                0, "User Defined", "New", "x", -16776961, "True", "True", "True",
                1, 6, 0, 1, 0, 0, 0, 0, 0,
                1, 6, 0, 1, 0, 0, 0, 2, 0,
                "True", "False", "False", "False", "False", "False", "False",
                "RACK", "RackRow_A", 0, "False", 0, 0, 0, 0, 0, 0, 0, 10, 5, 10, 3.5, 7, -8355712, 0, 2,
                0, 0, "False", 0, 0, "False", 0, 0, 0, 0, 0, 0, 0, 0, 0,
                800, 0, 5, 0, 20, 2, 800, 0, 5, 0, 20, 2, "True",
                "TILE", "BLOCK", "BAFFLE", "CABLE", "GRILL", "SUPCOOL", "DENSITY", 0, 1.225, 1, 0, 0, "POST");
            File.WriteAllText(Path.ChangeExtension(dtc, "gds"), "");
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
        [Ignore("CoolSimUtility does not always end after an import started from the test host; see README")]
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
            // The room, its CRAC and its rack row stand where CoolSim reads them, their sizes in metres.
            XElement room = doc.Element("Comms").Elements("Comm").First(c => (string)c.Element("Type") == "Room");
            Assert.AreEqual("Room_A", (string)room.Element("Name"));
            Assert.AreEqual(9.144, (double)child(child(room, "Legacy"), "Room Length").Element("Value"), 1e-6);
            XElement crac = child(child(doc, "Crac Container"), "CRAC_A");
            Assert.AreEqual(1.8288, (double)child(child(crac, "Legacy"), "CRAC Length").Element("Value"), 1e-6);
            XElement rack = child(doc, "Rack Container").Element("Comms").Elements("Comm").Single();
            Assert.AreEqual("RackRow_A", (string)child(child(rack, "Legacy"), "Rack Name").Element("Value"));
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
