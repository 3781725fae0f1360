/*
 * Node view spec whose only behaviour is setting the DebugPropertySheet control type.
 */
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Interfaces;

namespace Welvoro.Comm.Gui.ViewSpecs
{
	public class DebugPropertySheetViewSpec : NodeViewSpec
	{
		public DebugPropertySheetViewSpec()
			: base()
		{
			m_type = ControlTypes.DebugPropertySheet;
		}
	}
}
