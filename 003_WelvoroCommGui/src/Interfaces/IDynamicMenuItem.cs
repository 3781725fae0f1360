/*
 * Builds menu entries on demand from a context and handles the entry the user chooses.
 */
using System.Collections.Generic;
using Welvoro.Comm.Context;

namespace Welvoro.Comm.Gui.Interfaces
{
	public interface IDynamicMenuItem
	{
		List<DynamicMenuEntry> GetEntries( ICommContext context );

		void Choose( DynamicMenuEntry entry, ICommContext context );
	}
}
