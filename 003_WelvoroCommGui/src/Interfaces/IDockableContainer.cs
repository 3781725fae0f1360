/*
 * Shows a dockable document view spec inside a container.
 */
namespace Welvoro.Comm.Gui.Interfaces
{
	public interface IDockableContainer
	{
		void Show( IDockableDocumentViewSpec doc );
	}
}
