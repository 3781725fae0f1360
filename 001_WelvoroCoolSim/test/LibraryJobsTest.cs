using System;
using System.Collections.Generic;
using System.Linq;
using Microsoft.VisualStudio.TestTools.UnitTesting;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Graphics.Setup;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.CoolSim.Comms;
using Welvoro.CoolSim.Specs;
using static Welvoro.CoolSim.Test.CoolSimStart;
using static Welvoro.CoolSim.Test.DialogsTest;

namespace Welvoro.CoolSim.Test
{
    /// <summary>
    /// A part of the library placed into the room: the browser's row carries the part's GUID, the
    /// 3D view turns its drop into the graphics engine's AddNewGraphicsObject at the point picked
    /// (under Mono the view has no picture to pick from, so the test sends what it sends).
    /// </summary>
    [TestClass]
    public class LibraryJobsTest
    {
        static GraphicsComm Graphics => (GraphicsComm)App["GraphicsEngine"];

        /// <summary>
        /// A library holding one CRAC, put in as Add to Library puts the room's CRAC in (and takes
        /// it out of the room).
        /// </summary>
        internal static ILibraryComm LibraryWithACrac(string name, CoolSimDoc doc)
        {
            string dir = Scratch("libjobs");
            var library = App.CreateLibrary(name, dir, true, Context);
            var crac = Add<Crac>(doc, CracId, 2, 1);
            crac.SetFieldValue<string>("ModelName", "DX-40");
            crac.SetFieldValue<string>("MakerName", "Acme");
            library.InsertInLibrary("CRAC", crac, Context);
            library.Publish(Context);
            doc.RemoveObject(crac, Context);
            return library;
        }

        [TestMethod]
        public void LibraryPartIsPlacedEditedAndRemoved()
        {
            CoolSimDoc doc = Room(12, 3, 10);
            LibraryWithACrac("LibraryJobs_Library", doc);

            string guid = LibraryCatalogReader.Read("LibraryJobs_Library", "CRAC", Context).Shown().Single().Guid;
            Graphics.HandleCommandEvent(Graphics, new CommandEventArgs("AddNewGraphicsObject", Graphics.GUID, Context,
                new Dictionary<string, object> { ["NewFrom"] = "", ["NewGeometryGuid"] = guid, ["PositionX"] = 6.0, ["PositionY"] = 0.0, ["PositionZ"] = 5.0 }, "", CommandMode.Targeted));
            var placed = doc.GetActiveChildrenUnderRoot<GeometryComm>(Context).OfType<Crac>().Single();
            Assert.AreEqual(6.0, placed.Transform.Translation.X.Value, 1e-6);
            Assert.AreEqual("DX-40", placed.GetFieldValue<string>("ModelName"));

            // the placed CRAC is selected; its Edit task opens its editor, its Remove task takes it out
            var tasks = App.GetCommChildren<PelneRenCurrentTasksViewSpec>(true).Single();
            tasks.RefreshValues(Context, true);
            tasks.GetCommChildren<ButtonViewSpec>(false).Single(b => b.Label.StartsWith("Edit")).FirePressed(true);
            IViewSpec editors = (IViewSpec)((IViewSpec)((IGuiSpecSystem)App["Dialogs"])[0])["EditorDialogs"];
            editors.GetCommChildren<EditorViewSpec>(true).Single(e => e.GetGuiAid().GetOriginalObject(Context) == placed).CloseOut(Context);
            // the user answers Yes to "Remove "CRAC_0"?"
            Modal(() => tasks.GetCommChildren<ButtonViewSpec>(false).Single(b => b.Label.StartsWith("Remove")).FirePressed(true),
                f => f.DialogResult = System.Windows.Forms.DialogResult.Yes);
            Assert.AreEqual(0, doc.GetActiveChildrenUnderRoot<GeometryComm>(Context).OfType<Crac>().Count());
        }

        /// <summary>
        /// In admin mode (Ctrl+Shift+X, A) the browser shows its Options menu, whose Export Current
        /// Catalog exports the catalog shown.
        /// </summary>
        [TestMethod]
        public void OptionsMenuExportsTheCatalogShown()
        {
            LibraryWithACrac("LibraryJobs_Catalogs", Room(12, 3, 10));
            new Welvoro.CoolSim.Actions.ActionToggleAdminMode().Run(App, new CommandEventArgs("ToggleAdminMode", App, Context, new Dictionary<string, object>()));
            LibraryBrowserViewSpec browser = App.LibraryBrowser;
            try
            {
                browser.CurrentLibraryName = "LibraryJobs_Catalogs";
                browser.CurrentTableName = "CRAC";
                browser.Open(Context);
                MenuStripViewSpec options = browser.GetCommChildren<MenuStripViewSpec>(true).Single();
                Assert.IsTrue(options.ControlProxy.Visible, "no Options menu");
                // the user cancels the file dialog the export opens
                Modal(() => options.GetCommChildren<MenuItemViewSpec>(true).Single(m => m.Name == "ExportCurrentCatalog").FireChecked(true), f => { });
                var export = (Welvoro.CoolSim.Commands.ExportCatalogCommand)Welvoro.Comm.Atoms.PathComm.FindObject("$(CurrentApplication)/Commands/[0]/AdvancedCommands/CmdExpCurCat", Context);
                Assert.AreEqual("LibraryJobs_Catalogs/CRAC", export.LibraryName + "/" + export.CatalogName);
            }
            finally
            {
                App.SetIsRunningInAdminMode(false, Context);
                browser.RefreshValues(Context, true);
            }
        }
    }
}
