/*
 * Exposes a default id and default property tests and names, and resolves the default id against a
 * context.
 */
using Welvoro.Comm.Context;

namespace Welvoro.Comm.Gui.Interfaces
{
	public interface IDefaultId
	{
		string DefaultId { get; set; }
		string DefaultPropertyTests { get; set; }
		string DefaultPropertyNames { get; set; }
		
		string GetDefaultId( ICommContext context );
	}
}
