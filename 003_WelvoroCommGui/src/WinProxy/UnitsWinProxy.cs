/*
 * Behaves as its ChoiceWinProxy base; construction only defers to it.
 */
using System.Windows.Forms;

namespace Welvoro.Comm.Gui.WinProxy
{
    public class UnitsWinProxy : ChoiceWinProxy
    {
        protected override void constructControls()
        {
            base.constructControls();
        }
    }
}
