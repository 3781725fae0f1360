/*
 * Combines action handling and GUI commands, and runs a named rule against a view spec.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;

namespace Welvoro.Comm.Gui.Interfaces
{
	public interface IRuleAction : IActionHandler, IActionGuiCommand
	{
		void RunRule( string action, IViewSpec spec, ICommContext context );
	}
}
