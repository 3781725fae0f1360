using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using Microsoft.VisualStudio.TestTools.UnitTesting;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.CoolSim.Comms;
using static Welvoro.CoolSim.Test.CoolSimStart;
using static Welvoro.CoolSim.Test.DialogsTest;
using static Welvoro.CoolSim.Test.EditorUnitsTest;

namespace Welvoro.CoolSim.Test
{
    /// <summary>The CRAC editor's status and capacity, and the blocks of the Design tool bar.</summary>
    [TestClass]
    public class CracEditorJobsTest
    {
        static string SuppliedAir()
        {
            string row = null;
            Modal(() => Menu("PreSimulationReportMenuItem"), f => row = Get<ListView>(f, "reportListView").Items.Cast<ListViewItem>()
                .Where(i => i.Text == "Total air supplied from Downflow CRACs").Select(i => i.SubItems[1].Text).Single());
            return row;
        }

        /// <summary>
        /// A running CRAC's editor shows "CRAC On" set; the thermostat typed, OK: it supplies its
        /// air as before, in the report and to the solver. "Fan Only" chosen, OK: the fan alone runs.
        /// </summary>
        [TestMethod]
        public void CracEditedKeepsSupplyingItsAirAndShowsItsStatus()
        {
            CoolSimDoc doc = Room(12, 3, 9);
            var crac = Add<Crac>(doc, CracId, 3, 3);
            string supplied = SuppliedAir();
            EditorViewSpec editor = Open(doc, crac);
            Assert.IsTrue(((RadioButton)Field(editor, "Local Coil On").ControlProxy.RawControl).Checked, "CRAC On is not set");
            Type(editor, "Thermostat Temperature", "25");
            editor.FireEditorOK(true);
            Application.DoEvents();
            Assert.AreEqual(supplied, SuppliedAir());
            Assert.IsTrue(crac.CoilOn.Value && !crac.FanOn.Value);
            string para;
            ((CoolSimPackage)Context.CurrentPackage).GeneratePara(out para, Context);
            StringAssert.Contains(para, "CS_crac_activity_status[0] = \"active\"");
            editor = Open(doc, crac);
            ((RadioButton)Field(editor, "Local Fan On").ControlProxy.RawControl).PerformClick();
            editor.FireEditorOK(true);
            Application.DoEvents();
            Assert.IsTrue(crac.FanOn.Value && !crac.CoilOn.Value);
        }

        /// <summary>
        /// The Thermostat Position shows the unit's Return set; Supply chosen, OK:
        /// the unit holds Supply, and opened again the editor shows it set.
        /// </summary>
        [TestMethod]
        public void ThermostatPositionIsShownAndKept()
        {
            CoolSimDoc doc = Room(12, 3, 9);
            var crac = Add<Crac>(doc, CracId, 3, 3);
            EditorViewSpec editor = Open(doc, crac);
            Assert.IsTrue(((RadioButton)Field(editor, "Return Position").ControlProxy.RawControl).Checked, "Return is not set");
            ((RadioButton)Field(editor, "Supply Position").ControlProxy.RawControl).PerformClick();
            editor.FireEditorOK(true);
            Application.DoEvents();
            Assert.IsTrue(crac.Supply.Value && !crac.Return.Value);
            editor = Open(doc, crac);
            try { Assert.IsTrue(((RadioButton)Field(editor, "Supply Position").ControlProxy.RawControl).Checked, "Supply is not set"); }
            finally { editor.CloseOut(Context); }
        }

        /// <summary>The General tab's Cooling Capacity: 85500 W typed, OK; opened again it shows 85500 W.</summary>
        [TestMethod]
        public void CoolingCapacityTypedOnTheGeneralTabIsKept()
        {
            CoolSimDoc doc = Room(12, 3, 9);
            var crac = Add<Crac>(doc, CracId, 3, 3);
            EditorViewSpec editor = Open(doc, crac);
            ((IUnitsView)Field(editor, "Cooling Capacity Copy").ControlProxy).Units = "W";
            Type(editor, "Cooling Capacity Copy", "85500");
            editor.FireEditorOK(true);
            Application.DoEvents();
            Assert.AreEqual(85500, crac.CoolingCapacity.Value, 1e-6);
            editor = Open(doc, crac);
            try { Assert.AreEqual("85500 W", Seen(editor, "Cooling Capacity Copy")); }
            finally { editor.CloseOut(Context); }
        }

        /// <summary>Each block the Design tool bar places shows its type in the block editor's Type box (an irregular polygon is a column, as made).</summary>
        [TestMethod]
        public void BlocksFromTheDesignToolbarShowTheirType()
        {
            CoolSimDoc doc = Room(12, 3, 9);
            var shown = new List<string>();
            foreach (ButtonViewSpec button in DesignToolbarTest.DragButtons.Where(b => b.Name.EndsWith("Block")))
            {
                var block = Add<Welvoro.Comm.Graphics.Interfaces.IGeometryComm>(doc, button.ReferenceTypeId, 4, 4);
                EditorViewSpec editor = Open(doc, block);
                try { shown.Add(button.Name + ": " + ((Control)Field(editor, "BlockType").ControlProxy.RawControl).Text); }
                finally { editor.CloseOut(Context); }
            }
            CollectionAssert.AreEqual(new[] { "RectangularBlock: In Room", "CylindricalBlock: In Room", "RegularPolygonBlock: In Room", "IrregularPolygonBlock: Column" }, shown, string.Join(", ", shown));
        }
    }
}
