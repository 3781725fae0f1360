/*
 * SplitContainer that turns on double buffering at construction to reduce repaint flicker.
 */
namespace Welvoro.Comm.Gui.UtilityControls {
  using System.Windows.Forms;

  public class ExtendedSplitContainer : SplitContainer {
    
    public ExtendedSplitContainer() {
      this.SetStyle(ControlStyles.DoubleBuffer, true);
    }
  }
}
