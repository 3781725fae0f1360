using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using Microsoft.VisualStudio.TestTools.UnitTesting;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.UserControls;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Singletons;
using Welvoro.CoolSim.Comms;
using Welvoro.CoolSim.DataComms;
using Welvoro.CoolSim.Extensions;
using static Welvoro.CoolSim.Test.CoolSimStart;
using static Welvoro.CoolSim.Test.DialogsTest;

namespace Welvoro.CoolSim.Test
{
    /// <summary>Values typed into the editors and shown by the reports, each in its unit.</summary>
    [TestClass]
    public class EditorUnitsTest
    {
        /// <summary>The editor the program opens on the object (CoolSimGraphicsComm.OpenEditor).</summary>
        internal static EditorViewSpec Open(CoolSimDoc doc, Welvoro.Comm.Graphics.Interfaces.IGeometryComm obj)
        {
            App.GetCommChildren<CoolSimGraphicsComm>(true).Single().OpenEditor(doc, obj, Context);
            IViewSpec editors = (IViewSpec)((IViewSpec)((IGuiSpecSystem)App["Dialogs"])[0])["EditorDialogs"];
            return editors.GetCommChildren<EditorViewSpec>(true).Single(e => e.GetGuiAid().GetOriginalObject(Context) == obj);
        }

        internal static IViewSpec Field(EditorViewSpec editor, string name)
        {
            return editor.GetCommChildren<IViewSpec>(true).First(v => v.Name == name && v.ControlProxy is IValue);
        }

        /// <summary>A value typed into a field, in the units it shows: the field reports the change.</summary>
        static void Type(EditorViewSpec editor, string name, string value)
        {
            ((IValue)Field(editor, name).ControlProxy).StringValue = value;
            ((dynamic)Field(editor, name)).FireValueChanged(true);
        }

        /// <summary>The text a number field shows and the unit beside it, as far as it is on screen.</summary>
        static string Seen(EditorViewSpec editor, string name)
        {
            var control = (FloatCtrl)Field(editor, name).ControlProxy.RawControl;
            UnitCtrl unit = All(control).OfType<UnitCtrl>().Single();
            return All(control).OfType<TextBox>().First().Text + (unit.Visible && unit.Width > 0 && unit.Height > 0 ? " " + unit.Units : "");
        }

        /// <summary>
        /// The CRAC editor: the cooling method and a capacity typed, OK; opened again it shows the
        /// method, and the capacity whole with its unit beside it.
        /// </summary>
        [TestMethod]
        public void CracEditorShowsTheCapacityWholeWithItsUnitAndKeepsTheMethod()
        {
            CoolSimDoc doc = Room(12, 3, 9);
            var crac = Add<Crac>(doc, CracId, 3, 3);
            EditorViewSpec editor = Open(doc, crac);
            string units = ((IUnitsView)Field(editor, "Cooling Capacity").ControlProxy).Units;
            Type(editor, "Cooling Capacity", UnitsManager.Instance.ConvertDouble(80000, "CoolingCapacity", "W", units).ToString(System.Globalization.CultureInfo.InvariantCulture));
            Type(editor, "Cooling Method Choice", "Performance Data");
            editor.FireEditorOK(true);
            Application.DoEvents();
            editor = Open(doc, crac);
            try
            {
                Application.DoEvents();
                Assert.AreEqual("Performance Data", ((IValue)Field(editor, "Cooling Method Choice").ControlProxy).StringValue);
                Assert.AreEqual("80000 W", Seen(editor, "Cooling Capacity Copy"));
            }
            finally { editor.CloseOut(Context); }
        }
    
        /// <summary>
        /// The AHU editor (a CRAC's Open AHU Editor): fan efficiency and minimum fan fraction typed,
        /// Apply; opened again it shows them, and the CRAC's own flow, supply temperature and
        /// capacity are as they were.
        /// </summary>
        [TestMethod]
        public void AhuEditorKeepsTheFanValuesAndLeavesTheCracsOwn()
        {
            CoolSimDoc doc = Room(12, 3, 9);
            Crac crac = Add<Crac>(doc, CracId, 3, 3);
            double flow = crac.FlowRate.Value, supply = crac.SupplyTemperature.Value, capacity = crac.CoolingCapacity.Value;
            Form Editor() => Opened(() => new Welvoro.CoolSim.Commands.OpenAHUEditorCommand { DataPath = crac.GUID, TargetPaths = crac.GUID }.Run(App.GetCommChildren<CoolSimGraphicsComm>(true).Single(),
                new Welvoro.Comm.Commands.CommandEventArgs("OpenAHUEditor", crac.GUID, Context, new Dictionary<string, object>(), "", Welvoro.Comm.Commands.CommandMode.Targeted)));
            Form editor = Editor();
            Get<TextBox>(editor, "textBoxSupplyFanEfficiency").Text = "72";
            Get<TextBox>(editor, "textBoxMinimumFanFraction").Text = "0.45";
            Get<Button>(editor, "buttonApply").PerformClick();
            Application.DoEvents();
            editor = Editor();
            try
            {
                Assert.AreEqual("72", Get<TextBox>(editor, "textBoxSupplyFanEfficiency").Text);
                Assert.AreEqual("0.45", Get<TextBox>(editor, "textBoxMinimumFanFraction").Text);
                Assert.AreEqual(flow, crac.FlowRate.Value, 1e-9);
                Assert.AreEqual(supply, crac.SupplyTemperature.Value, 1e-9);
                Assert.AreEqual(capacity, crac.CoolingCapacity.Value, 1e-9);
            }
            finally { editor.Close(); }
        }

        /// <summary>
        /// The Pre-Simulation Report of a 12 m x 9 m room (its sizes kept in ft) with the 20000 W
        /// rack row: the heat density is over the floor area in the m2 it is labelled with.
        /// </summary>
        [TestMethod]
        public void PreSimulationReportGivesTheHeatDensityOverTheFloorInItsAreaUnit()
        {
            CoolSimDoc doc = Room(12, 3, 9);
            Add<RackRow>(doc, RackRowId, 4, 4);
            var rows = new List<string>();
            Modal(() => Menu("PreSimulationReportMenuItem"), f =>
                rows.AddRange(Get<ListView>(f, "reportListView").Items.Cast<ListViewItem>().Select(i => i.Text + " = " + i.SubItems[1].Text)));
            CollectionAssert.Contains(rows, "Total IT cooling load = 20000 W");
            CollectionAssert.Contains(rows, "Estimated heat density = 185.19 W/m2");
        }
    }
}
