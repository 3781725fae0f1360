/*
 * Describes one node of a tree view: a node view spec that keeps a detached flag and a tree-entry
 * script name as state. It also holds a protected TreeBuilderScriptEntry field that subclasses can
 * reach. The constructor turns on automatic context handling and sets the TreeItem control type,
 * and command events go to the base handler.
 */
using System.Collections.Concurrent;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Utils;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Containers;
using System.ComponentModel;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Gui.Extensions;
using static System.Net.Mime.MediaTypeNames;
using Welvoro.Comm.Gui.ViewSpecGroups;

namespace Welvoro.Comm.Gui.ViewSpecs
{
    public class TreeItemViewSpec : NodeViewSpec
    {
        protected TreeBuilderScriptEntry m_treeEntry;

        /// <summary>
        /// Protected so subclasses can read and set it directly. It has no default and stays null
        /// until TreeEntryScriptName is assigned.
        /// </summary>
        protected string m_treeEntryScriptName;              
        [StateProperty(FieldTypes.Boolean)]
        public virtual bool StartDetached { get { return m_startDetached; } set { m_startDetached = value; } }
       
        [StateProperty(FieldTypes.Text)]
        [Category("TreeView")]
        [Description("")]
        public virtual string TreeEntryScriptName { get { return m_treeEntryScriptName; } set { m_treeEntryScriptName = value; } }
        protected bool m_startDetached;
       
        public TreeItemViewSpec()
        {
            m_handleAutoContext = true;
            m_type = ControlTypes.TreeItem;
        }

        public override void HandleCommandEvent(ICommBase sender, CommandEventArgs args)
        {
            base.HandleCommandEvent(sender, args);
            var parent = m_treeEntry;
        }

        public static TreeItemViewSpec CreateTreeItems( string path, string datapath, string buddyId, string label, ICommContext context)
        {
            return new TreeItemViewSpec();
        }
    }
}
