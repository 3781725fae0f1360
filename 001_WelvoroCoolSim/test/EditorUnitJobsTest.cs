using System;
using System.Globalization;
using System.Linq;
using System.Windows.Forms;
using Microsoft.VisualStudio.TestTools.UnitTesting;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.UserControls;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.CoolSim.Comms;
using Welvoro.CoolSim.Extensions;
using static Welvoro.CoolSim.Test.CoolSimStart;
using static Welvoro.CoolSim.Test.DialogsTest;

namespace Welvoro.CoolSim.Test
{
    /// <summary>
    /// A unit chosen in an editor converts the value, is kept for that value alone when the editor
    /// opens again (Options > Units, "Show every value in these units" off), and shows no
    /// exception window (that job: CanvasJobsTest.NoExceptionAfterAUnitChangeInANewProject).
    /// </summary>
    [TestClass]
    public class EditorUnitJobsTest
    {
        static FloatCtrl Field(EditorViewSpec editor, string name) => (FloatCtrl)EditorUnitsTest.Field(editor, name).ControlProxy.RawControl;

        /// <summary>The unit picked from the field's list, as a user picks it.</summary>
        static void Pick(EditorViewSpec editor, string name, string unit) =>
            All(Field(editor, name)).OfType<ComboBox>().Single().SelectedItem = unit;

        /// <summary>The field's number and unit as shown.</summary>
        static string Seen(EditorViewSpec editor, string name) =>
            All(Field(editor, name)).OfType<TextBox>().First().Text + " " + Field(editor, name).Units;

        /// <summary>The unit picked in the editor, OK, and the editor opened again.</summary>
        internal static EditorViewSpec PickAndReopen(CoolSimDoc doc, Welvoro.Comm.Graphics.Interfaces.IGeometryComm obj, params string[] fieldsAndUnits)
        {
            EditorViewSpec editor = EditorUnitsTest.Open(doc, obj);
            for (int i = 0; i < fieldsAndUnits.Length; i += 2)
                Pick(editor, fieldsAndUnits[i], fieldsAndUnits[i + 1]);
            editor.FireEditorOK(true);
            Application.DoEvents();
            return EditorUnitsTest.Open(doc, obj);
        }

        /// <summary>
        /// A CRAC's Width (End Point X) in "in", OK, opened again: shown in inches; its depth
        /// keeps m.
        /// </summary>
        [TestMethod]
        public void CracKeepsTheUnitChosenForItsWidth()
        {
            CoolSimDoc doc = Room(12, 3, 9);
            var crac = Add<Crac>(doc, CracId, 3, 3);
            double width = crac.Size.X.Value;
            EditorViewSpec editor = PickAndReopen(doc, crac, "End Point X", "in");
            try
            {
                Assert.AreEqual((width / 0.0254).ToString("g4", CultureInfo.CurrentCulture) + " in", Seen(editor, "End Point X"));
                Assert.AreEqual("m", Field(editor, "End Point Z").Units);
            }
            finally { editor.CloseOut(Context); }
        }

        /// <summary>The rack row's heat load in kW and rack length in "in", OK, opened again: both kept.</summary>
        [TestMethod]
        public void RackRowKeepsTheUnitsChosenForItsHeatLoadAndRackSize()
        {
            CoolSimDoc doc = Room(12, 3, 9);
            var row = Add<RackRow>(doc, RackRowId, 4, 4);
            double heat = row.HeatLoad.Value;
            EditorViewSpec editor = PickAndReopen(doc, row, "Local Heat Load", "kW", "Local Rack Size X", "in");
            try
            {
                Assert.AreEqual((heat / 1000).ToString("g4", CultureInfo.CurrentCulture) + " kW", Seen(editor, "Local Heat Load"));
                Assert.AreEqual("in", Field(editor, "Local Rack Size X").Units);
                Assert.AreEqual("m", Field(editor, "Local Rack Size Z").Units);
            }
            finally { editor.CloseOut(Context); }
        }

        /// <summary>
        /// The cutout's Length (X) in "in", OK, opened again: that field shows inches, the others
        /// the units they showed before.
        /// </summary>
        [TestMethod]
        public void CutoutKeepsTheUnitForTheFieldItWasChosenIn()
        {
            CoolSimDoc doc = Room(12, 3, 9);
            var cutout = Add<Cutout>(doc, Id("Welvoro.CoolSim.Comms.Cutout"), 3, 3);
            string[] others = { "Start Point X", "Start Point Z", "Size Z" };
            EditorViewSpec editor = EditorUnitsTest.Open(doc, cutout);
            var units = others.Select(n => Field(editor, n).Units).ToList();
            editor.CloseOut(Context);
            editor = PickAndReopen(doc, cutout, "Size X", "in");
            try
            {
                Assert.AreEqual("12 in", Seen(editor, "Size X"));
                CollectionAssert.AreEqual(units, others.Select(n => Field(editor, n).Units).ToList());
            }
            finally { editor.CloseOut(Context); }
        }

        /// <summary>
        /// Room > Air &amp; Leakage > Tile Leakage, Volumetric: the value typed in m3/s, then the
        /// unit list switched to cfm: act has the dialog, its box and its unit list.
        /// </summary>
        static void TileLeakageInCfm(CoolSimDoc doc, decimal typed, Action<Form, NumericUpDown, ComboBox> act)
        {
            Form editor = Opened(() => App.GetCommChildren<CoolSimGraphicsComm>(true).Single().OpenEditor(doc, doc.GetRoom(), Context));
            try
            {
                Modal(() => Click(editor, "tileLeakageButton"), f =>
                {
                    Get<RadioButton>(f, "volumetricFlowratePerAreaRadioButton").Checked = true;
                    var box = Get<NumericUpDown>(f, "volumetricFlowrateAreaNumericUpDown");
                    var units = Get<ComboBox>(f, "unitComboBox");
                    box.Value = typed;
                    units.SelectedItem = "cfm";
                    Assert.AreEqual((double)typed / 0.0004719474432, (double)box.Value, 0.01);
                    act(f, box, units);
                });
            }
            finally { editor.Close(); }
        }

        /// <summary>
        /// Room > Air &amp; Leakage > Tile Leakage: 0.25 per area shown in cfm converts the number;
        /// applied in cfm, the room keeps 0.25 m3/s.
        /// </summary>
        [TestMethod]
        public void TileLeakageConvertsTheFlowrateToTheUnitChosen()
        {
            CoolSimDoc doc = Room(12, 3, 9);
            TileLeakageInCfm(doc, 0.25m, (f, box, units) => Get<Button>(f, "buttonApply").PerformClick());
            Assert.AreEqual(0.25, doc.GetRoom().VolumetricFlowratePerArea.Value, 1e-4);
        }

        /// <summary>
        /// Tile Leakage: 0.5 m3/s per area (above 1000 cfm) switched to cfm and back to m3/s:
        /// the box shows each, with no exception.
        /// </summary>
        [TestMethod]
        public void TileLeakageSwitchesALargeFlowrateToCfmAndBack()
        {
            TileLeakageInCfm(Room(12, 3, 9), 0.5m, (f, box, units) =>
            {
                units.SelectedItem = "m3/s";
                Assert.AreEqual(0.5, (double)box.Value, 1e-4);
            });
        }
    }
}
