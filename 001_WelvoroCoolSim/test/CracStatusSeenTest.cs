using System.Drawing;
using System.Windows.Forms;
using Microsoft.VisualStudio.TestTools.UnitTesting;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.CoolSim.Comms;
using static Welvoro.CoolSim.Test.CoolSimStart;
using static Welvoro.CoolSim.Test.EditorUnitsTest;

namespace Welvoro.CoolSim.Test
{
    /// <summary>The CRAC editor's On / Off / Fan Only status on screen.</summary>
    [TestClass]
    public class CracStatusSeenTest
    {
        /// <summary>
        /// The Thermal tab opened and laid out again: the CRAC Status radios lie on the page, below a
        /// Thermostat Position box as high as its two radios, not pushed off it by that box.
        /// </summary>
        [TestMethod]
        public void CracStatusShowsOnTheThermalTab()
        {
            CoolSimDoc doc = Room(12, 3, 9);
            EditorViewSpec editor = Open(doc, Add<Crac>(doc, CracId, 3, 3));
            try
            {
                var radio = (Control)Field(editor, "Local Coil On").ControlProxy.RawControl;
                Control page = radio;
                while (!(page is TabPage)) page = page.Parent;
                ((TabControl)page.Parent).SelectedTab = (TabPage)page;
                Application.DoEvents();
                page.PerformLayout();
                Application.DoEvents();
                Rectangle seen = page.RectangleToClient(radio.RectangleToScreen(radio.ClientRectangle));
                Assert.IsTrue(page.ClientRectangle.Contains(new Point(seen.Left, seen.Top + seen.Height / 2)), "CRAC On at " + seen + " on a page of " + page.ClientSize);
            }
            finally { editor.CloseOut(Context); }
        }
    }
}
