using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using Microsoft.VisualStudio.TestTools.UnitTesting;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.CoolSim.Comms;
using Welvoro.CoolSim.Extensions;
using static Welvoro.CoolSim.Test.CoolSimStart;
using static Welvoro.CoolSim.Test.DialogsTest;

namespace Welvoro.CoolSim.Test
{
    /// <summary>
    /// Add to Library with the libraries the start loads (the shipped CoolSim_Library and the
    /// user library), as CoolSim starts without -nolibs.
    /// </summary>
    [TestClass]
    public class AddToLibraryTest
    {
        /// <summary>
        /// The shipped library holds a CRAC, a rack row and a tile row, each placed into a room
        /// through the drop's command with its values.
        /// </summary>
        [TestMethod]
        public void ShippedLibraryPartsArePlacedIntoARoom()
        {
            WithLibraries(() =>
            {
                CoolSimDoc doc = Room(12, 3, 9);
                var shipped = new Dictionary<string, Type> { ["CRAC_Catalog"] = typeof(Crac), ["RACK_Catalog"] = typeof(RackRow), ["TILE_Catalog"] = typeof(TileRow) };
                foreach (var catalog in shipped)
                {
                    var parts = Welvoro.CoolSim.Specs.LibraryCatalogReader.Read("CoolSim_Library", catalog.Key, Context);
                    var part = parts.Shown().First();
                    Graphics.HandleCommandEvent(Graphics, new CommandEventArgs("AddNewGraphicsObject", Graphics.GUID, Context,
                        new Dictionary<string, object> { ["NewFrom"] = "", ["NewGeometryGuid"] = part.Guid, ["PositionX"] = 6.0, ["PositionY"] = 0.0, ["PositionZ"] = 4.0 }, "", CommandMode.Targeted));
                    var placed = doc.GetActiveChildrenUnderRoot<Welvoro.Comm.Graphics.Geometry.GeometryComm>(Context).Single(g => g.GetType() == catalog.Value);
                    // a tile row snaps to the floor's tiles
                    Assert.AreEqual(6.0, placed.Transform.Translation.X.Value, 0.61, catalog.Key);
                    Assert.AreEqual(parts.Title(part), placed.GetFieldValue<string>("ModelName"));
                }
            });
        }

        [TestMethod]
        public void AddToLibraryWritesTheCracIntoTheUserLibrary()
        {
            WithLibraries(() =>
            {
                CoolSimDoc doc = Room(12, 3, 9);
                Crac crac = Add<Crac>(doc, CracId, 3, 3);
                var add = new Welvoro.CoolSim.Commands.AddToLibraryCommand { DataPath = crac.GUID };
                var texts = AddedToLibrary(() => add.Run(Graphics, new CommandEventArgs("AddToLibrary", Graphics.GUID, Context, new Dictionary<string, object>(), "", CommandMode.Targeted)));
                StringAssert.Contains(string.Join("\n", texts), "Added “DX-40”");
                Assert.AreEqual(1, Welvoro.CoolSim.Specs.LibraryCatalogReader.Read("User_Library", "CRAC", Context).Count);
            });
        }

        /// <summary>Runs the body with the libraries loaded and an empty user library.</summary>
        internal static void WithLibraries(Action body)
        {
            string dir = Scratch("addlib");
            Environment.SetEnvironmentVariable("COOLSIM_USER_LIBRARIES", dir);
            // The shipped library as it ships (its source folder, no index yet): the copy beside the
            // test assembly keeps the index and the writes of earlier runs in the same tree.
            string shipped = System.IO.Path.GetFullPath(System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "CoolSim_Library"));
            foreach (string file in System.IO.Directory.GetFiles(shipped, "*", System.IO.SearchOption.AllDirectories))
            {
                string copy = System.IO.Path.Combine(dir, "CoolSim_Library", file.Substring(shipped.Length + 1));
                System.IO.Directory.CreateDirectory(System.IO.Path.GetDirectoryName(copy));
                System.IO.File.Copy(file, copy);
            }
            Environment.SetEnvironmentVariable("COOLSIM_LIBRARIES", dir);
            var noLibs = typeof(CoolSimApplication).GetField("m_dontLoadLibraries", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic);
            noLibs.SetValue(App, false);
            // as at the start: no library another test made is loaded
            App.Remove("Libraries");
            try
            {
                App.InitializeLibraries(Context);
                body();
            }
            finally
            {
                noLibs.SetValue(App, true);
                App.Remove("Libraries");
            }
        }

        /// <summary>Runs what opens the Add to Library window, fills it in as model "DX-40" by "Acme" into the user library and adds; returns the texts of the dialogs after it.</summary>
        internal static List<string> AddedToLibrary(Action open)
        {
            var texts = new List<string>();
            var timer = new Timer { Interval = 200 };
            bool clicked = false;
            timer.Tick += (o, e) =>
            {
                Form f = Application.OpenForms.Cast<Form>().LastOrDefault(x => x.Modal);
                if (f == null) return;
                if (!clicked && f is Welvoro.CoolSim.Forms.Views.AddToLibraryView)
                {
                    clicked = true;
                    var libraries = Get<ComboBox>(f, "libraryCombo");
                    libraries.SelectedIndex = libraries.Items.Cast<object>().ToList().FindIndex(c => (string)c.GetType().GetField("Value").GetValue(c) == "User_Library");
                    Get<ComboBox>(f, "catalogCombo").SelectedIndex = 0;
                    Get<TextBox>(f, "modelBox").Text = "DX-40";
                    Get<TextBox>(f, "makerBox").Text = "Acme";
                    f.BeginInvoke((Action)(() => Get<Button>(f, "addButton").PerformClick()));
                    return;
                }
                texts.Add(f.Text + "\n" + string.Join("\n", f.Controls.Cast<Control>().Select(c => c.Text)));
                f.Close();
            };
            timer.Start();
            try { open(); }
            finally { timer.Stop(); timer.Dispose(); }
            return texts;
        }

        static CoolSimGraphicsComm Graphics => App.GetCommChildren<CoolSimGraphicsComm>(true).Single();
    }
}
