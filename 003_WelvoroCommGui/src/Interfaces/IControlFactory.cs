/*
 * Creates control proxies, either from a view spec or from a control type and target, and resolves
 * a view spec for data under a parent.
 */
using Welvoro.Comm.Specs;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Base;

namespace Welvoro.Comm.Gui.Interfaces
{
	public interface IControlFactory
	{
		IControlProxy GetNewControl( IViewSpec spec );
		IControlProxy GetNewControl( ControlTypes controlType, ControlTargets target );

		IViewSpec GetView( ICommBase data, IViewSpec parent );
	}
}
