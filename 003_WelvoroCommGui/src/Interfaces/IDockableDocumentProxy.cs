/*
 * Lets callers ask whether a dockable document proxy is collapsed.
 */
namespace Welvoro.Comm.Gui.Interfaces
{
	public interface IDockableDocumentProxy
	{
		bool IsCollapsed();
	}
}
