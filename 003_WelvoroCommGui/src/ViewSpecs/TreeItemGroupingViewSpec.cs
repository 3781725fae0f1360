/*
 * Describes a grouping tree item: a TreeItemViewSpec subtype that declares its own detached flag
 * and tree-entry script name as state properties. Its constructor turns on automatic context
 * handling and sets the TreeItem control type. Command events pass straight to the base handler.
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
    public class TreeItemGroupingViewSpec : TreeItemViewSpec
    {
        TreeBuilderScriptEntry m_treeEntry;

        /// <summary>
        /// These private fields back the properties declared in this class. They are separate from
        /// the protected fields of the same names in TreeItemViewSpec, so values set through this
        /// type are held here.
        /// </summary>
        private string m_treeEntryScriptName;              
        [StateProperty(FieldTypes.Boolean)]
        public virtual bool StartDetached { get { return m_startDetached; } set { m_startDetached = value; } }
       
        [StateProperty(FieldTypes.Text)]
        [Category("TreeView")]
        [Description("")]
        public virtual string TreeEntryScriptName { get { return m_treeEntryScriptName; } set { m_treeEntryScriptName = value; } }
        private bool m_startDetached;
        public TreeItemGroupingViewSpec()
        {
            m_handleAutoContext = true;
            m_type = ControlTypes.TreeItem;
        }

        public override void HandleCommandEvent(ICommBase sender, CommandEventArgs args)
        {
            base.HandleCommandEvent(sender, args);
            var parent = m_treeEntry;
        }

        public static TreeItemViewSpec CreateTreeItems(string path, string datapath, string buddyId, string label, ICommContext context)
        {
            return new TreeItemViewSpec();
        }
    }
}
