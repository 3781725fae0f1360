using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.Actions;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Values;
using Welvoro.Comm.Values.Filters;
using Welvoro.Comm.Environment;


namespace Welvoro.Comm.Gui.ViewSpecs
{
	/// <summary>
	/// Panel showing the debug context; only the control type is set.
	/// </summary>
	public class DebugContextPanelViewSpec : PanelViewSpec
	{
		public DebugContextPanelViewSpec()
			: base()
		{
			m_type = ControlTypes.DebugContextPanel;
		}
	}
}
