using WeifenLuo.WinFormsUI.Docking;

namespace Welvoro.Comm.Gui.UserControls
{
    /// <summary>
    /// Classic theme for docking panel.
    /// </summary>
    public class ClassicDockTheme : VS2005Theme
    {
        /// <summary>
        /// Settings are applied in the constructor so every panel using this theme inherits them.
        /// </summary>
        public ClassicDockTheme()
        {
            // Zero padding makes docked panels sit flush against each other.
            Measures.DockPadding = 0;
            ShowAutoHideContentOnHover = true;
        }
    }
}
