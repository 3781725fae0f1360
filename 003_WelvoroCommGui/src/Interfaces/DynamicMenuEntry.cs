/*
 * Plain settable data for one menu entry: Enabled starts true, and the text properties start null.
 */
using Welvoro.Comm.Base;

namespace Welvoro.Comm.Gui.Interfaces
{
    public class DynamicMenuEntry
    { 
        public bool Enabled { get; set; } = true;
        public string Label { get; set; }
        public string Hint { get; set; }
        public string ToolTip { get; set; }
        public string Value { get; set; }
    }
}
