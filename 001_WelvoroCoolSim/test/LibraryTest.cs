using System.Linq;
using System.Windows.Forms;
using Microsoft.VisualStudio.TestTools.UnitTesting;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.CoolSim.Specs;
using static Welvoro.CoolSim.Test.CoolSimStart;

namespace Welvoro.CoolSim.Test
{
    /// <summary>
    /// View > Library and the Design tool bar's Library button open the library browser.
    /// </summary>
    [TestClass]
    public class LibraryTest
    {
        /// <summary>
        /// The Library button docks the browser at the main window's left edge and slides it in,
        /// with its pane inside the sliding window rather than off its edge.
        /// </summary>
        [TestMethod]
        public void LibraryButtonSlidesTheBrowserIn()
        {
            Form main = (Form)((IViewSpec)App.AppSpec).ControlProxy.RawControl;
            main.Show();
            try
            {
                var design = App.GetCommChildren<CoolSimGraphicsWinManViewSpec>(true).First();
                design.GetCommChildren<ButtonViewSpec>(true).First(b => b.Name == "Libraries").FirePressed(true);
                Application.DoEvents();

                Control view = App.LibraryBrowser.View;
                Assert.IsNotNull(view, "the browser was not opened");
                Control pane = view.FindForm().Parent;
                Assert.IsTrue(pane.Right > 0 && pane.Left < pane.Parent.Width / 2 && pane.Height > 0,
                    "pane " + pane.Bounds + " in " + pane.Parent.Bounds);
            }
            finally
            {
                main.Hide();
            }
        }
    }
}
