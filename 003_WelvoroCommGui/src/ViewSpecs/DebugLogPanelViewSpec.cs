/*
 * Panel view spec that only sets the DebugLogPanel control type.
 */
using Welvoro.Comm.Gui.Interfaces;

namespace Welvoro.Comm.Gui.ViewSpecs
{
	public class DebugLogPanelViewSpec : PanelViewSpec
	{
		public DebugLogPanelViewSpec()
			: base()
		{
			m_type = ControlTypes.DebugLogPanel;
		}
	}
}
