/*
 * Describes a node in a multi-column sub-tree by its colors, font, name, tag and value, and
 * exposes its tree control and parent node.
 */
using Welvoro.Comm.Containers;

namespace Welvoro.Comm.Gui.Interfaces
{
	public interface IMultiColumnSubTreeNode
	{
		System.Drawing.Color BackColor { get; set; }
		System.Drawing.Color Color { get; set; }
		System.Drawing.Font Font { get; set; }
		ITreeViewControl TreeViewControl { get; }
		string Name { get; set; }
		bool PrintValueOnBar { get; set; }
		object Tag { get; set; }
		ITreeNode TreeNodeParent { get; }
		object Value { get; set; }
	}
}
