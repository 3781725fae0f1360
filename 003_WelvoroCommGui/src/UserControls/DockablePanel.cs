using WeifenLuo.WinFormsUI.Docking;

namespace Welvoro.Comm.Gui.UserControls
{
    /// <summary>
    /// The dock panel of a DockableContainerViewSpec; it carries the suite's dock theme, without
    /// which the panel can show no content.
    /// </summary>
    public class DockablePanel : DockPanel
    {
        public DockablePanel()
        {
            Theme = new DaylightDockTheme();
        }
    }
}
