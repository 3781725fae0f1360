using System.Collections.Generic;
using System.Windows.Forms;
using Microsoft.VisualStudio.TestTools.UnitTesting;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Graphics.Setup;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.CoolSim.Comms;
using static Welvoro.CoolSim.Test.CoolSimStart;

namespace Welvoro.CoolSim.Test
{
    /// <summary>Keys typed outside the 3D view, in a panel of the main window that takes key strokes.</summary>
    [TestClass]
    public class KeyJobsTest
    {
        static void Type(Control control, Keys key, char keyChar)
        {
            var flags = System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance;
            typeof(Control).GetMethod("OnKeyDown", flags).Invoke(control, new object[] { new KeyEventArgs(key) });
            typeof(Control).GetMethod("OnKeyPress", flags).Invoke(control, new object[] { new KeyPressEventArgs(keyChar) });
        }

        /// <summary>A letter typed in the Messages panel's table runs no shortcut (it ran every key press shortcut, undo of the last drop among them); Ctrl+Z there undoes.</summary>
        [TestMethod]
        public void LetterTypedInTheMessagesPanelRunsNoShortcut()
        {
            CoolSimDoc doc = Room(12, 3, 10);
            var graphics = (GraphicsComm)App["GraphicsEngine"];
            var drop = new Dictionary<string, object> { ["NewFrom"] = "", ["ReferenceTypeId"] = CracId, ["PositionX"] = 3.0, ["PositionY"] = 0.0, ["PositionZ"] = 3.0 };
            graphics.HandleCommandEvent(graphics, new CommandEventArgs("AddNewGraphicsObject", graphics.GUID, Context, drop, "", CommandMode.Targeted));
            var table = (Control)App.FindObject<MessageTableViewSpec>("$(CurrentApplication)/MessageView/[0]/MessagesLink/MessageTable", Context).ControlProxy.RawControl;
            Type(table, Keys.A, 'a');
            Assert.AreEqual(1, doc.GetCommChildren<Crac>(true).Count, "typing a letter undid the drop");
            Type(table, Keys.Z | Keys.Control, '\x1a');
            Assert.AreEqual(0, doc.GetCommChildren<Crac>(true).Count, "Ctrl+Z");
        }
    }
}
