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
        static EditorViewSpec Open(CoolSimDoc doc, Welvoro.Comm.Graphics.Interfaces.IGeometryComm obj)
        {
            App.GetCommChildren<CoolSimGraphicsComm>(true).Single().OpenEditor(doc, obj, Context);
            IViewSpec editors = (IViewSpec)((IViewSpec)((IGuiSpecSystem)App["Dialogs"])[0])["EditorDialogs"];
            return editors.GetCommChildren<EditorViewSpec>(true).Single(e => e.GetGuiAid().GetOriginalObject(Context) == obj);
        }

        static IViewSpec Field(EditorViewSpec editor, string name)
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
    }
}
