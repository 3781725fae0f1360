/*
 * Panel subclass that turns on double buffering to cut flicker, exposes show flags for its
 * horizontal and vertical scrollbars, and carries a helper that sizes its first child control
 * against the panel.
 */
namespace Welvoro.Comm.Gui.UtilityControls {
  using System;
  using System.Windows.Forms;
  using System.Runtime.InteropServices;


  public class ExtendedPanel : Panel {

    [DllImport("user32.dll", CharSet = CharSet.Auto)] 
    static extern bool ShowScrollBar(IntPtr hWnd, int wBar, bool bShow);

    /// <summary>
    /// Pixel amount by which the child is enlarged when one of its scrollbars shows.
    /// </summary>
    private const int SCROLL_SIZE = 17;
    /// <summary>
    /// wBar codes the Win32 ShowScrollBar call takes: 0 for the horizontal bar, 1 for the vertical
    /// one.
    /// </summary>
    private const int SB_HORZ = 0x0;
    private const int SB_VERT = 0x1;

    private bool m_showHoriz = true;
    private bool m_showVert = true;
    public bool ShowHorizontal {
      get {
        return (m_showHoriz);
      }
      set {
        m_showHoriz = value;
      }
    }

    public bool ShowVertical {
      get {
        return (m_showVert);
      }
      set {
        m_showVert = value;
      }
    }

    public ExtendedPanel() {
      this.SetStyle(ControlStyles.DoubleBuffer, true);
    }

    /// <summary>
    /// Only a ScrollableControl in Controls[0] is sized; it grows by SCROLL_SIZE in each axis whose
    /// crossing bar is visible, pushing that bar past the panel edge, so a 200x100 panel whose
    /// child shows a horizontal bar sets the child height to 117.
    /// </summary>
    private void ResetSize() {
      if ((Controls.Count > 0) && (Controls[0] is ScrollableControl)) {
        ScrollableControl pCntl = (ScrollableControl)Controls[0];
        if (pCntl.HorizontalScroll.Visible) {
          pCntl.Height = Height + SCROLL_SIZE;
        } else {
          pCntl.Height = Height;
        }
        if (pCntl.VerticalScroll.Visible) {
          pCntl.Width = Width + SCROLL_SIZE;
        } else {
          pCntl.Width = Width;
        }
      }
    }
  }
}
