namespace Welvoro.Comm.Gui.Interfaces
{
	/// <summary>
	/// Control that hosts one editor page; layout passes stop at it.
	/// </summary>
	public interface IEditorPage
	{
	}
}
