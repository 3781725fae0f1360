using System;
using System.Windows.Forms;

namespace Welvoro.CoolSim.Forms.Views
{
    /// <summary>
    /// Scales lengths designed at 96 DPI to the screen's DPI. Stands in for
    /// Control.LogicalToDeviceUnits, which Mono's Windows Forms lacks.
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
                    using (System.Drawing.Graphics g = System.Drawing.Graphics.FromHwnd(IntPtr.Zero))
                    {
                        s_dpi = g.DpiX;
                    }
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
