/*
 * TabPage that uses the visual-style background, hides its own scrollbars and offers a helper to
 * size its first child.
 */
namespace Welvoro.Comm.Gui.UtilityControls {
  using System;
  using System.Windows.Forms;

  public class ExtendedTab : TabPage {
    private const int SCROLL_SIZE = 17;

    public ExtendedTab() {
      this.UseVisualStyleBackColor = true;
      this.HorizontalScroll.Visible = false;
      this.VerticalScroll.Visible = false;
    }

    protected override void OnResize(EventArgs eventargs) {
      base.OnResize(eventargs);
    }

    /// <summary>
    /// A first child that is a ScrollableControl gets its horizontal bar hidden and the tab's
    /// height; it is also 17 px wider than the tab when its vertical bar shows, which pushes that
    /// bar out of view: a 300-wide tab gives 317.
    /// </summary>
    public void ResetSize() {
      if ((Controls.Count > 0) && (Controls[0] is ScrollableControl)) {
        ScrollableControl pCntl = (ScrollableControl)Controls[0];
        pCntl.HorizontalScroll.Visible = false;
        pCntl.Height = Height;
        if (pCntl.VerticalScroll.Visible) {
          pCntl.Width = Width + SCROLL_SIZE;
        } else {
          pCntl.Width = Width;
        }
      }
    }
  }
}
