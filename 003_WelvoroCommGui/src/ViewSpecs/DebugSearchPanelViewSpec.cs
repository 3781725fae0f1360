/*
 * Panel view spec that only sets the DebugSearchPanel control type.
 */
namespace Welvoro.Comm.Gui.ViewSpecs
{
	public class DebugSearchPanelViewSpec : PanelViewSpec
	{
		public DebugSearchPanelViewSpec()
			: base()
		{
			m_type = Interfaces.ControlTypes.DebugSearchPanel;
		}
	}
}
