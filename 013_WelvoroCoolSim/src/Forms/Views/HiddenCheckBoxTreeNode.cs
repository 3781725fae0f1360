/*
 * A TreeNode subclass that adds no members; each constructor passes its arguments unchanged to the
 * matching TreeNode constructor. Its only difference from TreeNode is its type, so code holding a
 * node can tell it apart with a type check.
 */
using System.Windows.Forms;
using System.Runtime;
using System.Runtime.Serialization;

namespace Welvoro.CoolSim.Forms.Views
{
    public class HiddenCheckBoxTreeNode : TreeNode
    {
        public HiddenCheckBoxTreeNode() : base()
        { }
        public HiddenCheckBoxTreeNode(string text) : base(text)
        { }
        public HiddenCheckBoxTreeNode(string text, TreeNode[] children) : base(text, children) { }
        public HiddenCheckBoxTreeNode(string text, int imageIndex, int selectedImageIndex) : base(text, imageIndex, selectedImageIndex) { }
        public HiddenCheckBoxTreeNode(string text, int imageIndex, int selectedImageIndex, TreeNode[] children) : base(text, imageIndex, selectedImageIndex, children) { }
        /// <summary>
        /// Used when a node is deserialized; it forwards to TreeNode's serialization constructor.
        /// </summary>
        protected HiddenCheckBoxTreeNode(SerializationInfo serializationInfo, StreamingContext context) : base(serializationInfo, context) { }

    }
}
