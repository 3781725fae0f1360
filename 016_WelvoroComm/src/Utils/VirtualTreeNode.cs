/*
 * Subclass of ObjectItemInfo whose getNewObjectItemInfo override returns a new VirtualTreeNode and
 * ignores the context.
 */
using Welvoro.Comm.Context;

namespace Welvoro.Comm.Utils
{
    public class VirtualTreeNode : ObjectItemInfo
    {
        #region IObjectItemInfo Members
        protected override IObjectItemInfo getNewObjectItemInfo(ICommContext context)
        {
            return new VirtualTreeNode();
        }
        #endregion
    }
}
