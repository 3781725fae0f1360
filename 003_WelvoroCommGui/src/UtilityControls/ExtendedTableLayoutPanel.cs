/*
 * Double-buffered TableLayoutPanel with stored show flags for its horizontal and vertical
 * scrollbars and a RowCountEx alias for RowCount.
 */
namespace Welvoro.Comm.Gui.UtilityControls {
  using System;
  using System.Windows.Forms;
  using System.Runtime.InteropServices;


  public class ExtendedTableLayoutPanel : TableLayoutPanel {

    [DllImport("user32.dll", CharSet = CharSet.Auto)]
    static extern bool ShowScrollBar(IntPtr hWnd, int wBar, bool bShow);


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

    public ExtendedTableLayoutPanel() {
      this.SetStyle(ControlStyles.DoubleBuffer, true);
    }

    /// <summary>
    /// Reads and writes RowCount directly, so both names change the same table row count.
    /// </summary>
    public int RowCountEx {
      get { return RowCount; }
      set { RowCount = value; } 

    }
  }
}
