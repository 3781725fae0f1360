using System.Collections.Generic;
using System.Linq;
using Microsoft.VisualStudio.TestTools.UnitTesting;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.CoolSim.Comms;
using Welvoro.CoolSim.Specs;
using static Welvoro.CoolSim.Test.CoolSimStart;

namespace Welvoro.CoolSim.Test
{
    /// <summary>
    /// The main window's Tasks panel follows the selection made in the room.
    /// </summary>
    [TestClass]
    public class PanelsTest
    {
        /// <summary>
        /// Selecting an object, as the graphics view asks the graphics engine to, puts its Edit and
        /// Remove buttons into the Tasks panel.
        /// </summary>
        [TestMethod]
        public void TasksPanelShowsTheSelectedObjectsTasks()
        {
            CoolSimDoc doc = Room(12, 3, 9);
            var crac = Add<Crac>(doc, CracId, 4, 4);
            var graphics = (Welvoro.Comm.Graphics.Setup.GraphicsComm)App["GraphicsEngine"];
            var selected = new Dictionary<string, object> { { "SelectedId", crac.GUID } };
            graphics.HandleCommandEvent(graphics, new CommandEventArgs("RequestSelectObject", graphics.GUID, Context, selected, "", CommandMode.Targeted));

            var tasks = (PelneRenCurrentTasksViewSpec)((CommBase)((CommBase)((CommBase)App.GetChildByName("Tasks")).GetChildByName("RootSpec")).GetChildByName("TasksLink")).GetChildByName("TasksGroup");
            CollectionAssert.AreEquivalent(new[] { "Edit " + crac.Name, "Remove " + crac.Name },
                tasks.GetCommChildren<ButtonViewSpec>(false).Select(b => b.Label).ToList());
        }
    }
}
