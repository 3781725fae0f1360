using System;
using System.Drawing;
using System.Windows.Forms;

namespace Welvoro.Comm.Gui
{
    /// <summary>
    /// Scales lengths designed at 96 DPI to the screen's DPI, as Control.LogicalToDeviceUnits
    /// does; Mono's Windows Forms has no LogicalToDeviceUnits or DeviceDpi.
    /// </summary>
    public static class DpiUnits
    {
        private static float s_dpi;

        public static int Px(Control control, int logical)
        {
            if (s_dpi == 0)
            {
                try
                {
                    using (Graphics g = Graphics.FromHwnd(IntPtr.Zero))
                        s_dpi = g.DpiX;
                }
                catch (Exception)
                {
                    s_dpi = 96;
                }
            }
            return (int)Math.Round(logical * s_dpi / 96.0);
        }
    }
}
