/*
 * Links view specs by path, resolving the linked spec and its uplink and downlink control proxies
 * from a context.
 */
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Specs;

namespace Welvoro.Comm.Gui.Interfaces
{
	public interface ILinkerViewSpec : IViewSpec
	{
		string LinkPath { get; set; }
		ILinkerViewSpec GetLinkedViewSpec( ICommContext context );
		IControlProxy GetUplink( ICommContext context );
		IControlProxy GetDownlink( ICommContext context );
	}
}
