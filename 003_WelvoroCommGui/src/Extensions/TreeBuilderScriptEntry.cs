using Welvoro.Comm.Commands;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Interfaces;
using System.Collections.Generic;

namespace Welvoro.Comm.Gui.Extensions
{
    /// <summary>
    /// Defines the common entry point for the tree builder view specs
    /// </summary>
    public class TreeBuilderScriptEntry : ViewSpecScriptEntry
    {
        /// <summary>
        /// Handle command events for tree builder view specs
        /// </summary>
        public override void HandleCommandEvent(ICommBase sender, CommandEventArgs args)
        {
            // Derived scripts should call this base handler so view-spec handling is kept.
            base.HandleCommandEvent(sender, args);
        }

        /// <summary>
        /// Called after a tree node has been added
        /// </summary>
        public virtual void AfterAddingTreeNode(IViewSpec viewNode, IViewSpec parentNode, ICommContext context)
        {
        }

        /// <summary>
        /// Hook called after a tree node is removed; does nothing by default.
        /// </summary>
        public virtual void AfterRemovingTreeNode(IViewSpec viewNode, ICommContext context)
        {
        }


        /// <summary>
        /// Hook called after a node is moved under a new parent; does nothing by default.
        /// </summary>
        public virtual void AfterMoveTreeNode(IViewSpec viewNode, IViewSpec destParentNode, ICommContext context)
        {
        }

        /// <summary>
        /// Gets the selection after and before the change.
        /// </summary>
        public virtual void AfterSelectionChanged(List<IViewSpec> toViewNodes, List<IViewSpec> fromViewNodes, ICommContext context)
        {

        }

        /// <summary>
        /// Hook called before a node is refreshed; does nothing by default.
        /// </summary>
        public virtual void BeforeRefreshTreeNode(IViewSpec viewNode, ICommContext context)
        {

        }
    }
}
