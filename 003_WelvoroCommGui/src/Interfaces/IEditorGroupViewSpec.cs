namespace Welvoro.Comm.Gui.Interfaces
{
	/// <summary>
	/// Group of an editor whose children are the editor's pages.
	/// </summary>
	public interface IEditorGroupViewSpec : IViewSpec
	{
	}
}
