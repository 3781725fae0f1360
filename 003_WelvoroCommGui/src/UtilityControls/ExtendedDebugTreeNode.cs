namespace Welvoro.Comm.Gui.UtilityControls
{
  /// <summary>
  /// This is a tree node that only passes its constructor arguments through to ExtendedTreeNode.
  /// </summary>
  public class ExtendedDebugTreeNode : ExtendedTreeNode
  {
    /// <summary>
    /// Initializes a new instance of the <see cref="ExtendedDebugTreeNode"/> class.
    /// </summary>
    /// <param name="text">The text.</param>
    /// <param name="imageIndex">Index of the image.</param>
    /// <param name="selectedImageIndex">Index of the selected image.</param>
    public ExtendedDebugTreeNode(string text, int imageIndex, int selectedImageIndex)
    : base(text, imageIndex, selectedImageIndex)
    {
    }

    /// <summary>
    /// Initializes a new instance of the <see cref="ExtendedDebugTreeNode"/> class.
    /// </summary>
    public ExtendedDebugTreeNode()
    {
    }
  }
}
