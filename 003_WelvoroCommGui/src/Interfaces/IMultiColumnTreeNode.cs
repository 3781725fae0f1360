namespace Welvoro.Comm.Gui.Interfaces
{
	/// <summary>
	/// Node of a multi-column tree; its column values are IMultiColumnSubTreeNode items.
	/// </summary>
	public interface IMultiColumnTreeNode : ITreeNode
	{
	}
}
