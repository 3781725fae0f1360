/*
 * Supplies a VS2015-style docking theme. Its palette bytes are read from an embedded .vstheme
 * resource. It removes dock padding and shows auto-hidden content on hover.
 */
using System;
using System.Collections.Generic;
using System.IO;
using WeifenLuo.WinFormsUI.Docking;
using WeifenLuo.WinFormsUI.ThemeVS2015;

namespace Welvoro.Comm.Gui.UserControls
{
    public class DaylightDockTheme : VS2015ThemeBase
    {
        public DaylightDockTheme()
          : base(palette())
        {
            Measures.DockPadding = 0;
            base.ShowAutoHideContentOnHover = true;
        }

        /// <summary>
        /// It is static because it runs as the argument to the base constructor, before the
        /// instance exists.
        /// </summary>
        static byte[] palette()
        {
            using (Stream s = typeof(DaylightDockTheme).Assembly.GetManifestResourceStream("Welvoro.Comm.Gui.Resources.DaylightDockTheme.vstheme"))
            using (MemoryStream ms = new MemoryStream())
            {
                s.CopyTo(ms);
                return ms.ToArray();
            }
        }
    }
}
