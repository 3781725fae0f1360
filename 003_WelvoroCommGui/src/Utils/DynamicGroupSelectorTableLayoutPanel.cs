/*
 * A TableLayoutPanel subclass with no members of its own; it behaves exactly like its base class.
 */
using System.Windows.Forms;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.ViewSpecs;

namespace Welvoro.Comm.Gui.Utils
{
    public class DynamicGroupSelectorTableLayoutPanel : TableLayoutPanel
    {
        public DynamicGroupSelectorTableLayoutPanel()
            : base()
        {
        }
    }
}
