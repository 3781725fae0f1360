/*
 * A node view spec that differs from its base only by setting the element-host control type in its
 * constructor.
 */
using Welvoro.Comm.Commands;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Interfaces;

namespace Welvoro.Comm.Gui.ViewSpecs
{
	public class ElementHostViewSpec: NodeViewSpec
	{
		public ElementHostViewSpec()
		{
			m_type = ControlTypes.ElementHost;
		}
	}
}
