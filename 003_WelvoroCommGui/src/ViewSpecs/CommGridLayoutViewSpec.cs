/*
 * Node view spec tagged with the CommGridLayout control type; its Rebuild and ApplyValues
 * overrides pass straight to the base with the same arguments.
 */
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Interfaces;

namespace Welvoro.Comm.Gui.ViewSpecs
{
	public class CommGridLayoutViewSpec : NodeViewSpec
	{
		public CommGridLayoutViewSpec()
			: base()
		{
			m_type = ControlTypes.CommGridLayout;
		}

		public override void Rebuild(ICommContext context, bool recurse)
		{
			base.Rebuild(context, recurse);
		}

		public override void ApplyValues(ICommContext context, bool recurse)
		{
			base.ApplyValues(context, recurse);
		}
	}
}
