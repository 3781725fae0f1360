/*
 * Panel view spec that only sets its control type to DebugContextPanel; all other behaviour comes
 * from PanelViewSpec.
 */
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.Actions;
using Welvoro.Comm.Commands;


namespace Welvoro.Comm.Gui.ViewSpecs
{
	public class DebugContextPanelViewSpec : PanelViewSpec
	{
		public DebugContextPanelViewSpec()
			: base()
		{
			m_type = ControlTypes.DebugContextPanel;
		}
	}
}
