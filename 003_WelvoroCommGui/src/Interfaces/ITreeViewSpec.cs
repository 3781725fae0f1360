namespace Welvoro.Comm.Gui.Interfaces
{
	/// <summary>
	/// View spec shown as a tree.
	/// </summary>
	public interface ITreeViewSpec : IViewSpec
	{
	}
}
