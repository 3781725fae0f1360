using System.Linq;
using Microsoft.VisualStudio.TestTools.UnitTesting;
using Welvoro.Comm.Graphics.ViewSpecs;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.CoolSim.Actions;
using static Welvoro.CoolSim.Test.CoolSimStart;

namespace Welvoro.CoolSim.Test
{
    /// <summary>The View menu's 3D view items as a user chooses them from the main menu.</summary>
    [TestClass]
    public class MenuJobsTest
    {
        static void Choose(string menuItem)
        {
            App.GetCommChildren<MenuItemViewSpec>(true).Single(m => m.Name == menuItem).FireChecked(true);
        }

        /// <summary>Standard Views turns the design view; Shadows switches the view's shadows on.</summary>
        [TestMethod]
        public void StandardViewsAndShadows()
        {
            Room(12, 3, 10);
            var view = ActionPressViewportButton.FindViewport(App).GetCommChildren<GraphicsViewportViewSpec>(true).First();
            Choose("TopViewMenuItem");
            Assert.AreEqual("Top", view.InitialView.ToString());
            Choose("FrontViewMenuItem");
            Assert.AreEqual("Front", view.InitialView.ToString());
            Choose("ShadowsMenuItem");
            Assert.IsTrue(view.HasShadows && ActionPressViewportButton.IsChecked(App, "Toggle Shadows"), "shadows");
            Choose("ShadowsMenuItem");
            Choose("PerspectiveViewMenuItem");
        }
    }
}
