/*
 * Node view spec whose only behaviour is setting the DebugTree control type.
 */
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Base;
using Welvoro.Comm.Specs;

namespace Welvoro.Comm.Gui.ViewSpecs
{
	public class DebugTreeViewSpec : NodeViewSpec
	{
		public DebugTreeViewSpec()
			:base()
		{
			m_type = ControlTypes.DebugTree;
		}
	}
}
