using System;
using System.Windows.Forms;
using Microsoft.VisualStudio.TestTools.UnitTesting;
using Welvoro.Comm.Base;
using Welvoro.Comm.Gui.ViewSpecs;
using static Welvoro.CoolSim.Test.CoolSimStart;

namespace Welvoro.CoolSim.Test
{
    /// <summary>The Messages panel's table, as the application's "MessageView" holds it.</summary>
    [TestClass]
    public class MessagesTableTest
    {
        /// <summary>A letter key typed on a message row starts no edit of its text (under Mono the grid began one whatever its EditMode, and the key replaced the message's text).</summary>
        [TestMethod]
        public void KeyTypedOnAMessageRowStartsNoEdit()
        {
            App.GetMessageLibrary().AddWarning("Typed key", "A message", Context);
            var table = ((IContainerComm)App["MessageView"]).GetCommChildByName<MessageTableViewSpec>("MessageTable", true);
            var grid = (DataGridView)table.ControlProxy.RawControl;
            table.RefreshValues(Context, true);
            grid.CurrentCell = grid.Rows[grid.Rows.Count - 1].Cells["Message"];
            object[] key = { Message.Create(grid.Handle, 0x100 /* WM_KEYDOWN */, (IntPtr)Keys.A, IntPtr.Zero) };
            typeof(Control).GetMethod("ProcessKeyEventArgs", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance).Invoke(grid, key);
            Assert.IsFalse(grid.IsCurrentCellInEditMode, "the key began an edit of the message's text");
        }
    }
}
