/*
 * Group box with double buffering on to reduce repaint flicker.
 */
using System.Windows.Forms;

namespace Welvoro.Comm.Gui.UtilityControls
{
  public class ExtendedGroupBox : GroupBox
  {
    public ExtendedGroupBox() : base()
    {
      SetStyle(ControlStyles.DoubleBuffer, true);
    }
  }
}
