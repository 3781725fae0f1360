/*
 * Windows Forms control that shows a hierarchy of comm objects as a tree, with a toolbar of view
 * options and a right-click menu that runs methods on the clicked comm. Each refresh throws the
 * tree away and rebuilds it: refreshTree picks the root (the set root, else the application comm),
 * getTreeNode turns each comm into a labelled node using the comm's QueryForInfo answer, and
 * populateTree recurses through state appliers, side-hierarchy groups and ordinary children. While
 * nodes are built, two dictionaries are filled (node to comm, comm to primary node). Selection,
 * expansion, the context menu and the add-comm dialogs all work through these dictionaries.
 * AppComm must be set before the first refresh, because the icon loading and the root fallback
 * both dereference it.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.ComponentModel;
using System.Reflection;
using System.Windows.Forms;
using System.Xml.Serialization;

using Welvoro.Comm.Containers;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Expressions;
using Welvoro.Comm.Gui.Forms;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Extensions;

#nullable enable

namespace Welvoro.Comm.Gui.UserControls
{
    /// <summary>
    /// Toolbar check items set the view flags below, and changing any of them triggers a full
    /// rebuild, so every display change goes through refreshTree.
    /// </summary>
    public class CommTreeCtrl : UserControl
    {
        /// <summary>
        /// m_showAppliersState, m_showDetailName and m_showSideTrees decide what the rebuild
        /// includes. Their defaults of true match the Checked state the designer gives the menu
        /// items.
        /// </summary>
        bool m_showAppliersState = true;
        bool m_showDetailName = true;
        bool m_showSideTrees = true;
        bool m_showSimplePropertyView = true;
        bool m_showChildIndex = true;
        Dictionary<ICommBase, Dictionary<String, TreeNode>> m_folderGroups = new Dictionary<ICommBase, Dictionary<string, TreeNode>>();
        /// <summary>
        /// InitializeComponent must run first because it creates commTree. It also wires
        /// AfterSelect and MouseUp; BeforeExpand is wired here.
        /// </summary>
        public CommTreeCtrl()
        {
            m_startAge = System.DateTime.Now;
            InitializeComponent();
            m_extraViewSpecs = new List<string>();

            m_contextMenu = new ContextMenu();
            m_icons = new ImageList();
            // A null root makes refreshTree fall back to the application comm as the top node.
            m_root = null;
            
            // Both maps are filled together by getTreeNode. Side-tree nodes go only into
            // m_nodeToComm, so m_commToNode always points at a comm's normal place in the tree.
            m_commToNode = new Dictionary<ICommBase, TreeNode>();
            m_nodeToComm = new Dictionary<TreeNode, ICommBase>();

            commTree.FullRowSelect = true;
            commTree.BeforeExpand += new TreeViewCancelEventHandler(commTree_BeforeExpand);
        }

        /// <summary>
        /// Must be assigned before RefreshTree, since updateImages and refreshTree use it with the
        /// null-forgiving operator.
        /// </summary>
        public IApplicationComm? AppComm
        {
            set { m_applicationComm = value; }
            get {return m_applicationComm; }
        }

        IApplicationComm? m_applicationComm;
        IContainerComm? m_root;

        /// <summary>
        /// Holds the selection that was active before a right-click moved it, and the node of a
        /// comm just added through AddComm.
        /// </summary>
        TreeNode ? m_oldSelectNode;
        ContextMenu m_contextMenu;
        bool m_isAttachedToData = false;
        List<string> m_extraViewSpecs;
        ImageList m_icons;

        /// <summary>
        /// When a comm occurs more than once in the normal hierarchy, the node built last wins this
        /// entry.
        /// </summary>
        Dictionary<ICommBase, TreeNode> m_commToNode;
        /// <summary>
        /// Keys are TreeNode instances that a rebuild replaces, so refreshTree clears this map each
        /// time.
        /// </summary>
        Dictionary<TreeNode, ICommBase> m_nodeToComm;

        public bool IsToolbarVisible
        {
            get {return this.toolStrip1.Visible; }
            set { this.toolStrip1.Visible = value;}
        }

        /// <summary>
        /// The setter only writes Checked when it differs from the field. Writing it changes the
        /// item's CheckState, which runs showStateAppliersToolStripMenuItem_CheckStateChanged: that
        /// handler raises ShowAppliers and rebuilds the tree.
        /// </summary>
        public bool ShowAppliersState
        {
            get { return this.m_showAppliersState; }
            set { 
                this.m_showAppliersState = value;
                if (this.showStateAppliersToolStripMenuItem.Checked != m_showAppliersState)
                    this.showStateAppliersToolStripMenuItem.Checked = this.m_showAppliersState;
            }
        }
        public event OnSelectCommHandler? SelectComm;
        public event OnPreMethodArgsDialogOpen? PreMethodArgsDialogOpen;
        public event OnSearchWanted? SearchWanted;
        public event OnStateApplierShowChanged? ShowAppliers;
        public event OnPostConstructionTreeNode? PostConstructionTreeNode;
        DateTime m_startAge;
        /// <summary>
        /// Null until RefreshTree or RefreshTreeColors first assigns it. expandOnceVisibleNodes
        /// dereferences it with !, so it is only called from those two methods.
        /// </summary>
        List<ICommBase>? m_curExpanded;

        #region public methods
        /// <summary>
        /// Only stores the root; the tree shows it after the next RefreshTree call.
        /// </summary>
        public virtual void SetCommRoot(IContainerComm root)
        {
            this.m_root = root;
        }
        /// <summary>
        /// Going back to the application comm as root takes effect at once, because this method
        /// rebuilds.
        /// </summary>
        public virtual void ResetCommRoot()
        {
            this.m_root = null;
            RefreshTree();
        }
        /// <summary>
        /// Only comms that have a primary node are selected; others are ignored silently. Setting
        /// SelectedNode raises AfterSelect, so SelectComm listeners are told.
        /// </summary>
        public void SetSelectedComm(ICommBase comm)
        {
            if (m_commToNode.ContainsKey(comm))
            {
                expandParentNodes(comm);
                this.commTree.SelectedNode = m_commToNode[comm];
            }
        }
        /// <summary>
        /// The colour sits on the current node object, so the next rebuild, which makes new nodes,
        /// drops it.
        /// </summary>
        public void ColorSelectedNode(Color color)
        {
            if(this.commTree.SelectedNode!=null)
                this.commTree.SelectedNode.BackColor = color;
        }
        /// <summary>
        /// Returns null when nothing is selected or when the selected node is not in m_nodeToComm.
        /// </summary>
        public ICommBase? GetSelectedComm()
        {
            TreeNode selected = this.commTree.SelectedNode;
            if (selected != null)
            {
                if (this.m_nodeToComm.ContainsKey(selected))
                {
                    ICommBase comm = m_nodeToComm[selected];
                    if (comm != null)
                        return comm;
                }
            }

            return null;
        }
        public void RefreshTree()
        {
            RefreshTree(false);
        }
        /// <summary>
        /// fullRefresh reaches refreshTree as clearAll. The scroll offset is saved before the
        /// rebuild and put back afterwards so the view does not jump.
        /// </summary>
        public void RefreshTree(bool fullRefresh)
        {
            m_curExpanded = new List<ICommBase>();
            Point curPt = this.commTree.AutoScrollOffset;
            refreshTree(fullRefresh);
            expandOnceVisibleNodes();
            this.commTree.AutoScrollOffset = curPt;
        }
        /// <summary>
        /// Runs the same steps as RefreshTree(false): a full rebuild that keeps the scroll offset.
        /// </summary>
        public void RefreshTreeColors()
        {
            m_curExpanded = new List<ICommBase>();
            Point curPt = this.commTree.AutoScrollOffset;
            refreshTree(false);
            expandOnceVisibleNodes();
            this.commTree.AutoScrollOffset = curPt;
        }
        public void Collapse()
        {
            this.commTree.CollapseAll();
        }
        public void ExpandAll()
        {
            this.commTree.ExpandAll();
        }
        #endregion
        #region controlled expand manangement
        /// <summary>
        /// For each comm in the list, expands its node and every ancestor. expandParentNodes throws
        /// if a listed comm has no primary node.
        /// </summary>
        private void expandOnceVisibleNodes()
        {
            foreach (ICommBase comm in m_curExpanded!)
            {
                expandParentNodes(comm);
            }
        }
        #endregion
        #region image manipuilations
        /// <summary>
        /// Fills the icon list once, loading the icons from the application resources.
        /// </summary>
        private void updateImages()
        {
            if (m_icons.Images.Count == 0)
            {
                // The order of these Add calls fixes every icon index used elsewhere. For example,
                // 15 is debug_register.png, 16 is debug_green_square.png and 27 is
                // debug_preference.png, counting from 0.
                m_icons.Images.Add(m_applicationComm!.GetResourceAsImage("debug_action.png"));
                m_icons.Images.Add(m_applicationComm!.GetResourceAsImage("debug_applibrary.png"));
                m_icons.Images.Add(m_applicationComm!.GetResourceAsImage("debug_atom.png"));
                m_icons.Images.Add(m_applicationComm!.GetResourceAsImage("debug_container.png"));
                m_icons.Images.Add(m_applicationComm!.GetResourceAsImage("debug_greenplus.png"));
                m_icons.Images.Add(m_applicationComm!.GetResourceAsImage("debug_guisystem.png"));
                m_icons.Images.Add(m_applicationComm!.GetResourceAsImage("debug_libraries.png"));
                m_icons.Images.Add(m_applicationComm!.GetResourceAsImage("debug_lock.png"));
                m_icons.Images.Add(m_applicationComm!.GetResourceAsImage("debug_message.png"));
                m_icons.Images.Add(m_applicationComm!.GetResourceAsImage("debug_puzzle.png"));
                m_icons.Images.Add(m_applicationComm!.GetResourceAsImage("debug_rootview.png"));
                m_icons.Images.Add(m_applicationComm!.GetResourceAsImage("debug_system.png"));
                m_icons.Images.Add(m_applicationComm!.GetResourceAsImage("debug_trigger.png"));
                m_icons.Images.Add(m_applicationComm!.GetResourceAsImage("debug_viewspec.png"));
                m_icons.Images.Add(m_applicationComm!.GetResourceAsImage("debug_module.png"));
                m_icons.Images.Add(m_applicationComm!.GetResourceAsImage("debug_register.png"));
                m_icons.Images.Add(m_applicationComm!.GetResourceAsImage("debug_green_square.png"));
                m_icons.Images.Add(m_applicationComm!.GetResourceAsImage("debug_clock.png"));
                m_icons.Images.Add(m_applicationComm!.GetResourceAsImage("debug_edit.png"));
                m_icons.Images.Add(m_applicationComm!.GetResourceAsImage("debug_error.png"));
                m_icons.Images.Add(m_applicationComm!.GetResourceAsImage("debug_world.png"));
                m_icons.Images.Add(m_applicationComm!.GetResourceAsImage("debug_config.png"));
                m_icons.Images.Add(m_applicationComm!.GetResourceAsImage("debug_folderminus.png"));
                m_icons.Images.Add(m_applicationComm!.GetResourceAsImage("debug_folderplus.png"));
                m_icons.Images.Add(m_applicationComm!.GetResourceAsImage("debug_scale.png"));
                m_icons.Images.Add(m_applicationComm!.GetResourceAsImage("debug_expression.png"));
                m_icons.Images.Add(m_applicationComm!.GetResourceAsImage("debug_profile.png"));
                m_icons.Images.Add(m_applicationComm!.GetResourceAsImage("debug_preference.png"));
                m_icons.Images.Add(m_applicationComm!.GetResourceAsImage("debug_package.png"));
                m_icons.Images.Add(m_applicationComm!.GetResourceAsImage("plug16.png"));

                // The list is attached, and the defaults set, only on this first fill. Later
                // refreshes skip the block because Count is no longer zero, and the same happens
                // if AddImage ran before the first refresh.
                this.commTree.ImageList = m_icons;
                // Index 16 (debug_green_square.png) is the default icon. getImageIndex also
                // returns it for comms that match no type.
                this.commTree.ImageIndex = 16;
                this.commTree.SelectedImageIndex = 16;
            }
        }
        /// <summary>
        /// Appends to the shared list, so the returned index follows the built-in icons. After the
        /// first refresh loads 30 icons, the first call returns 30.
        /// </summary>
        public int AddImage(Image image, string name)
        {
            this.m_icons.Images.Add(image);
            this.commTree.ImageList = m_icons;
            int index = this.m_icons.Images.Count - 1;

            return index;
        }

        int getImageIndex(ICommBase comm)
        {
            return getImageIndex(comm, ""); // default grouping name is empty
        }
        /// <summary>
        /// The first matching test wins, so the order matters. An IGuiSpecSystem is tested before
        /// ISpecSystem and gets 5 (debug_guisystem.png) when ManualSetup is true, else 29
        /// (plug16.png). IContainerComm is last, so 0 applies only to containers that match nothing
        /// more specific.
        /// </summary>
        int getImageIndex(ICommBase comm, string groupingName)
        {
            if (String.IsNullOrEmpty(groupingName))
            {
                if (comm is IApplicationComm)
                    return 21;
                if (comm is IApplicationLibraryComm)
                    return 1;
                if (comm is ILibraryComm || comm is LibraryContainerComm)
                    return 6;
                if (comm is IAtomComm)
                    return 2;
                if (comm is IMessageComm)
                    return 8;
                if (comm is RootNodeViewSpec)
                    return 10;
                if (comm is IGuiSpecSystem)
                {
                    if (((IPluginableSystem)comm).ManualSetup)
                        return 5;
                    else
                        return 29;
                }
                if (comm is ISpecSystem)
                    return 11;
                if (comm is ITriggerBase)
                    return 12;
                if (comm is IViewSpec)
                    return 13;
                if (comm is IAuthComm)
                    return 7;
                if (comm is PreferencesComm)
                    return 21;
                if (comm is PreferencesGroupComm)
                    return 27;
                if (comm is ReporterComm)
                    return 15;
                if (comm is SessionComm)
                    return 26;
                if (comm is RulesContainerBase)
                    return 24;
                if (comm is IExecutionContainerSystem)
                    return 12;
                if (comm is IExecutionContainer)
                    return 17;
                if (comm is IStateApplierContainer|| comm is IStateApplierCommandGroup)
                    return 9;
                if (comm is IStateApplierProperty)
                    return 18;
                if (comm is IPackageComm )
                    return 28;
                if (comm is IDocumentComm)
                    return 28;
                if (comm is IExpressionBase)
                    return 25;
                if (comm is ICommandBase)
                    return 14;
                if (comm is IContainerComm)
                    return 0;
            }
            else
            {
                // Any non-empty grouping name gives icon 27, whatever the comm's type.
                return 27;
            }
            // No match falls back to the tree's default icon, which is 16 once updateImages has
            // run.
            return commTree.ImageIndex;
        }
        #endregion
        #region colors/color refresh
        /// <summary>
        /// Starts at the application comm's primary node, so that comm must have been built by an
        /// earlier refresh, or the lookup throws.
        /// </summary>
        protected void refreshTreeColors()
        {
            refreshTreeColors(m_commToNode[m_applicationComm!]);
        }
        /// <summary>
        /// Visits the node first, then each subtree in child order (depth-first).
        /// </summary>
        protected void refreshTreeColors(TreeNode node)
        {
            refreshTreeColor(node);
            foreach (TreeNode subnode in node.Nodes)
                refreshTreeColors(subnode);
        }
        protected void refreshTreeColor(TreeNode node)
        {
        }
        #endregion
        #region refreshTree
        /// <summary>
        /// RefreshTree() - updates images/recurseivly calls
        /// </summary>
        private void refreshTree(bool clearAll)
        {
            // BeginUpdate and EndUpdate bracket the rebuild so the tree does not repaint once for
            // each added node.
            commTree.BeginUpdate();
            updateImages();

            // Both branches rebuild the whole tree from scratch. m_nodeToComm is cleared, so
            // entries for discarded nodes do not stay in it, while m_commToNode entries are
            // overwritten as comms are rebuilt.
            if (clearAll)
                commTree.Nodes.Clear();
            else
                commTree.Nodes.Clear();
            m_nodeToComm.Clear();

            IContainerComm comm;
            // A root set through SetCommRoot replaces the application comm as the single top node.
            if (m_root == null)
                comm = m_applicationComm!;
            else
                comm = m_root;

            TreeNode top = getTreeNode(comm);
            m_nodeToComm[top] = comm;
            m_commToNode[comm] = top;

            commTree.Nodes.Add(top);
            // Builds everything under the top node recursively before EndUpdate lets the tree
            // repaint.
            populateTree(comm, top);
            commTree.EndUpdate();
        }
        TreeNode getTreeNode(ICommBase comm)
        {
            return getTreeNode(comm, new Dictionary<string, object>());
        }
        /// <summary>
        /// data is changed in place: FullValue is written into it. populateTree passes one
        /// dictionary to several calls, so later calls see the values written by earlier ones.
        /// </summary>
        TreeNode getTreeNode(ICommBase comm, Dictionary<string, object> data)
        {
            // A caller-supplied ImageIndex overrides the type-based icon. Side-tree nodes use this
            // to get icon 15.
            int imageIndex = data.ContainsKey("ImageIndex") ? (int)data["ImageIndex"] : getImageIndex(comm);

            // FullValue is forced to the Show Detail Name setting unless the caller already passed
            // true. A true value stays true even when detail names are switched off.
            if (!data.ContainsKey("FullValue") || (bool)data["FullValue"] == false)
            {
                data["FullValue"] = this.m_showDetailName;
            }

            // The comm's answer must hold a string under "Name", which becomes the node text.
            // Otherwise the lookup or cast throws.
            Dictionary<String, Object> dataResult = comm.QueryForInfo(data, comm.CurrentContext);

            TreeNode result = new Welvoro.Comm.Gui.UtilityControls.ExtendedDebugTreeNode(((String)dataResult["Name"]), imageIndex, imageIndex);

            result.Tag = comm;
            m_nodeToComm[result] = comm;

            if (!data.ContainsKey("ShowSideways")) // sideways does not replace normal mapping!
                m_commToNode[comm] = result;
            
            // A BackColor in the caller's data takes priority over one returned by the comm.
            // ForeColor comes only from the comm's answer.
            if (data.ContainsKey("BackColor"))
            {
                result.BackColor =(Color) data["BackColor"];
            }
            else  if (dataResult.ContainsKey("BackColor"))
            {
                result.BackColor = (Color)dataResult["BackColor"];
            }

            if (dataResult.ContainsKey("ForeColor"))
            {
                result.ForeColor = (Color)dataResult["ForeColor"];
            }
            // Listeners may restyle the finished node. For ordinary nodes the group name passed is
            // an empty string.
            if (this.PostConstructionTreeNode != null)
                PostConstructionTreeNode(this, result, "", data);

            return result;
        }

        /// <summary>
        /// Asks the comm for its property groups but discards them. The node it builds goes only
        /// into m_nodeToComm, is never added to the tree, and the returned list is empty.
        /// </summary>
        protected virtual List<TreeNode> getGroupNodes(ICommBase comm, Dictionary<String, Object> data)
        {
            comm.GetPropertyGroups(m_applicationComm!.Session!.CurrentContext);

            int imageIndex = data.ContainsKey("ImageIndex") ? (int)data["ImageIndex"] : getImageIndex(comm);

            if (!data.ContainsKey("FullValue") || (bool)data["FullValue"] == false)
            {
                data["FullValue"] = this.m_showDetailName;
            }

            Dictionary<String, Object> dataResult = comm.QueryForInfo(data, comm.CurrentContext);

            TreeNode result = new Welvoro.Comm.Gui.UtilityControls.ExtendedDebugTreeNode(((String)dataResult["Name"]), imageIndex, imageIndex);

            result.Tag = comm;
            m_nodeToComm[result] = comm;

            return new List<TreeNode>();
        }
        /// <summary>
        /// Builds a node the same way getTreeNode does, but never touches m_commToNode and copies
        /// no colours. The group name is passed on to PostConstructionTreeNode listeners.
        /// </summary>
        protected virtual TreeNode getGroupNode(ICommBase comm, String groupName, Dictionary<String, Object> data)
        {
            int imageIndex = data.ContainsKey("ImageIndex") ? (int)data["ImageIndex"] : getImageIndex(comm);

            if (!data.ContainsKey("FullValue") || (bool)data["FullValue"] == false)
            {
                data["FullValue"] = this.m_showDetailName;
            }
            
            var groupData = comm.QueryForInfo(data, comm.CurrentContext);
            TreeNode result = new Welvoro.Comm.Gui.UtilityControls.ExtendedDebugTreeNode((string)groupData["Name"], imageIndex, imageIndex);

            result.Tag = comm;
            m_nodeToComm[result] = comm;

            if (this.PostConstructionTreeNode != null)
                PostConstructionTreeNode(this, result, groupName, data);

            return result;
        }
        private void populateTree(IContainerComm comm, TreeNode node)
        {
            populateTree(comm, node, false);
        }
        /// <summary>
        /// In normal mode each node's children come in this order: the state applier subtree, then
        /// one header per side hierarchy, then the comm's own children by index. In sideways-only
        /// mode only side children are added, placed straight under the node without a header.
        /// </summary>
        private void populateTree(IContainerComm comm, TreeNode node, bool sidwaysOnly)
        {
            TreeNodeCollection childNodes = node.Nodes;

            if (sidwaysOnly == false)
            {
                // The state applier is itself a container, so its whole subtree is built under its
                // own node.
                if (m_showAppliersState && comm is IStateApplierUser stateApplierUser && stateApplierUser.StateApplier != null)
                {
                    TreeNode state = getTreeNode(stateApplierUser.StateApplier);
                    childNodes.Add(state);
                    populateTree(stateApplierUser.StateApplier, state);
                }

                // Keyed by side-property name. If two pairs share a name, the later one replaces
                // the earlier.
                Dictionary<String, CBPair<string, ISideHierarchy>> sides = new Dictionary<string, CBPair<string, ISideHierarchy>>();

                if (m_showSideTrees && comm is ISideHierarchy sideHierarchy)
                {
                    foreach (CBPair<string, ISideHierarchy> pair in SearchManager.Instance.GetSideHierarchies<ISideHierarchy>(sideHierarchy, false, sideHierarchy.CurrentContext).Keys)
                    {
                        // Side properties with no resolvable children are dropped here, so no
                        // empty header node is created. getSideChildren therefore runs twice for
                        // each kept pair.
                        if (this.getSideChildren(pair).Count > 0)
                            sides[pair.First] = pair;
                    }
                }
                if (sides.Count > 0)
                {
                    foreach (String sideKey in sides.Keys)
                    {
                        CBPair<string, ISideHierarchy> pair = sides[sideKey];
                        List<ISideHierarchy> children = this.getSideChildren(pair);

                        Dictionary<String, object> data = new Dictionary<string, object>();
                        data["ShowSideways"] = true;
                        data["SidewaysName"] = sideKey;
                        // Icon 15 (debug_register.png) marks side-tree nodes. ShowSideways keeps
                        // them out of m_commToNode.
                        data["ImageIndex"] = 15;
                    
                        // The header node is built for the owning comm itself, using the side
                        // data. It goes under the current node, and the side children hang below
                        // it.
                        TreeNode retRoot = getTreeNode(pair.Second, data);
                        childNodes.Add(retRoot);

                        foreach (ISideHierarchy sideComm in children)
                        {
                            // Every child shares the same data dictionary, so FullValue written by
                            // the first getTreeNode call carries over to the rest.
                            TreeNode child = getTreeNode(sideComm, data);
                            retRoot.Nodes.Add(child);
                            // Side children expand only through their own side hierarchies, never
                            // through their ordinary children.
                            populateTree(sideComm, child, true);
                        }

                    }


                }
                // Ordinary children are added in container index order. Recursion happens only for
                // children that are containers themselves, so leaves end the walk.
                for (int i = 0; i < comm.Count; i++)
                {
                    TreeNode child = getTreeNode(comm[i]);
                    childNodes.Add(child);

                    if (comm[i] is IContainerComm)
                        populateTree((IContainerComm)comm[i], child);
                }

                return;
            }
            // Sideways-only mode needs the comm to be an ISideHierarchy; any other type makes this
            // cast throw.
            ISideHierarchy scomm = (ISideHierarchy)comm;

            // Works like the side-group loop above, but adds each side child directly under the
            // node with no header level.
            foreach (CBPair<string, ISideHierarchy> pair in SearchManager.Instance.GetSideHierarchies<ISideHierarchy>(scomm, false, scomm.CurrentContext).Keys)
            {
                List<ISideHierarchy> children = this.getSideChildren(pair);

                if (children.Count > 0)
                {
                    Dictionary<String, object> data = new Dictionary<string, object>();
                    data["ShowSideways"] = true;
                    data["SidewaysName"] = pair.First;
                    data["ImageIndex"] = 15;

                    foreach (ISideHierarchy sideComm in children)
                    {
                        TreeNode child = getTreeNode(sideComm, data);
                        childNodes.Add(child);
                        populateTree(sideComm, child, true);
                    }
                }

            }
        }
        #region Children Retreival
        /// <summary>
        /// pair.First names the side property and pair.Second is the comm that owns it. The result
        /// keeps the order of the collected ids.
        /// </summary>
        private List<ISideHierarchy> getSideChildren(CBPair<string, ISideHierarchy> pair)
        {
            ISideHierarchy scomm = pair.Second;
            String propName = pair.First;

            // 1) build property list for all child properties for comm type
            Dictionary<String, CBPair<PropertyInfo, PropertyInfo>> relatedProperties = SearchManager.Instance.GetSideProperties(scomm.GetType());

            // 2) collect ids to retreive comms - they also need to appropriate id properties,  for adding make sure they get set as well
            List<String> ids = SearchManager.Instance.GetChildrenSideHierarchy<ISideHierarchy>(relatedProperties, scomm, propName);

            // 3)  retreive the comms from applicaiton for given ids, add them to list
            List<ISideHierarchy> retVal = new List<ISideHierarchy>();

            foreach (String id in ids)
            {
                // Ids are resolved in the current application's context, not in the context of the
                // comm being expanded.
                ISideHierarchy targetComm = SearchManager.Instance.GetGuidById<ISideHierarchy>(id, 
                    ApplicationManager.Instance.CurrentApplication!.CurrentContext);

                // Ids that resolve to nothing are skipped, so the list can be shorter than ids.
                if (targetComm != null)
                    retVal.Add(targetComm);
            }
            return retVal;
        }
        #endregion
        #endregion
        #region event handlers
         public void AddComm()
        {
            AddComm<ICommBase>();
        }
        /// <summary>
        /// Opens a modal creation dialog for type T. An accepted comm is added to the selected
        /// node's comm under its Name.
        /// </summary>
        public void AddComm<T>() where T : ICommBase
        {
            CommCreate<T> commCreate = new CommCreate<T>();
            commCreate.ShowDialog();

            if (commCreate.IsAccepted)
            {
                ICommBase comm = commCreate.GetComm();

                // A node must be selected, and its comm must be a container. Otherwise the lookup
                // or the cast throws.
                IContainerComm parentComm = (IContainerComm)this.m_nodeToComm[this.commTree.SelectedNode];
                parentComm.Add(comm.Name!, comm);

                // Calls the private rebuild directly, so the scroll offset is not kept and
                // m_curExpanded is not reset here.
                this.refreshTree(false);
                this.expandParentNodes(comm);

                // The new comm's node is remembered and its ancestors are expanded, but the
                // selection is left where it was.
                this.m_oldSelectNode = this.m_commToNode[comm]!;
            }
        }
        /// <summary>
        /// Expands the comm's own node and then every ancestor up to the top. Throws
        /// KeyNotFoundException if the comm has no primary node.
        /// </summary>
        private void expandParentNodes(ICommBase comm)
        {
            TreeNode? node = m_commToNode[comm];
            while (node != null)
            {
                node.Expand();
                node = node.Parent;
            }
        }

        /// <summary>
        /// Side-tree nodes are in m_nodeToComm too, so selecting one also raises SelectComm with
        /// the comm it shows.
        /// </summary>
        private void commTree_AfterSelect(object sender, TreeViewEventArgs e)
        {
            TreeNode selected = this.commTree.SelectedNode;

            if (SelectComm != null && selected != null)
                if (m_nodeToComm.ContainsKey(selected))
                {
                    ICommBase comm = m_nodeToComm[selected];
                    SelectComm(this, comm);
                }
        }
        /// <summary>
        /// Only right-clicks on a node do anything. The click moves the selection onto that node,
        /// so SelectComm fires before the menu opens.
        /// </summary>
        private void commTree_MouseUp(object sender, MouseEventArgs e)
        {
            if (e.Button != MouseButtons.Right)
                return;

            Point pt = new Point(e.X, e.Y);
            TreeNode? node = commTree.GetNodeAt(pt);

            if (node == null)
                return;

            m_oldSelectNode = commTree.SelectedNode;
            commTree.SelectedNode = node;

            ICommBase comm = m_nodeToComm[node];

            // Maps each group name to the method names available for the comm; each group becomes
            // one submenu.
            Dictionary<String, List<String>> availmethods = CommFactory.GetAvailableMethodsForComm(comm);

            MenuItem?[] ccMenu = new MenuItem[availmethods.Count];

            int ccCounter = 0;
            foreach (String groupName in availmethods.Keys)
            {
                MenuItem?[] methodItems = new MenuItem[availmethods[groupName].Count];
                int counter = 0;
                MenuItem menuItem;
                foreach (String method in availmethods[groupName])
                {
                    // Argument types and names form a signature suffix. Two arguments of types
                    // Int32 and String named a and b give "(Int32 a, String b)"; a method without
                    // arguments gets no suffix.
                    List<CBPair<Type, string>> args = CommFactory.GetAvailableMethodArgsForComm(comm, method);

                    string argString = "";
                    if(args.Count>0)
                    {
                        argString = "(";
                        int argsWritten = 0;
                        foreach (CBPair<Type, string> argType in args)
                        {
                            argString += argType.First.Name + " " +argType.Second;
                            argsWritten++;
                            if (argsWritten != args.Count)
                                argString += ", ";
                        }
                        argString += ")";
                    }
                    {
                        // All method items share one click handler. The item text, method name
                        // plus signature, is all that handler gets to find the method.
                        MenuItem methodItem = new MenuItem(method + argString, new EventHandler(objectMethod_Click));
                        methodItems[counter++] = methodItem;
                    }
                }

                menuItem = new MenuItem(groupName.ToString(), methodItems);
                ccMenu[ccCounter++] = menuItem;
            }

            // One ContextMenu instance is reused: its items are replaced on each right-click and
            // it is shown at the click point inside the tree.
            m_contextMenu.MenuItems.Clear();
            m_contextMenu.MenuItems.AddRange(ccMenu);
            m_contextMenu.Show(commTree, pt);
        }
        private void setDocumentToolStripMenuItem_Click(object sender, EventArgs e)
        {
            ICommBase? selectedComm = GetSelectedComm();
            // A null selection fails this type test as well, so the handler does nothing without a
            // GUI spec system selected.
            if (!(selectedComm is IGuiSpecSystem))
                return;


            SelectComm<IDocumentComm> selectComm = new SelectComm<IDocumentComm>();
            // Needs a current package in the application context. The listed documents exclude GUI
            // spec systems.
            List<IDocumentComm> list = AppComm!.CurrentContext.CurrentPackage!.GetCommChildren<IDocumentComm>(false);
            int counter = 0;
            foreach (IDocumentComm comm in list)
            {
                if (comm is IGuiSpecSystem)
                    continue;
                // Labels are numbered from 1 over the listed documents only. With documents A, a
                // GUI spec system and B, the labels are A[1] and B[2].
                string name = string.Format("{0}[{1}]", comm.Name, ++counter);
                selectComm.AddItem(name, comm);
            }

            if (selectComm.ShowDialog() == DialogResult.OK)
            {
                if (selectComm.SelectedItem != null)
                {
                    // The chosen document becomes the current document of the selected system's
                    // context.
                    IDocumentComm comm = selectComm.SelectedItem;
                    ((IGuiSpecSystem)selectedComm!).CurrentContext.CurrentDocument = comm;
                }
            }
        }
        private void objectMethod_Click(object sender, EventArgs e)
        {
            MenuItem m = (MenuItem)sender;
            // The right-click already selected the clicked node, so this is the comm the menu was
            // built for.
            ICommBase comm = GetSelectedComm()!;
            string method = m.Text;
            List<CBPair<Type, string>> meths = CommFactory.GetAvailableMethodArgsForComm(comm, method);
            // A method starting with "Add" that takes one argument typed as ICommBase, or as a
            // type implementing it, is handled by opening a creation dialog, not the argument
            // picker.
            if (method.StartsWith("Add") && meths.Count == 1)
            {
                // GetInterface matches the interface by its name. The second test covers a
                // parameter declared as ICommBase itself, which does not list itself as an
                // interface.
                if (meths[0].First.GetInterface("ICommBase")!= null ||
                    meths[0].First == typeof(ICommBase))
                {
                    Type targetType = meths[0].First;
                    // The pairing tests run first, then the GUI-spec and view-spec rule, then
                    // matches on the parameter type alone. For example, an IPackageComm comm with
                    // an IDocumentComm parameter opens the document creation dialog.
                    if (comm is IApplicationComm &&
                        targetType == typeof(IPackageComm))
                    {
                        this.AddComm<IPackageComm>();
                        return;
                    }
                    if (comm is IPackageComm &&
                        targetType == typeof(IDocumentComm))
                    {
                        this.AddComm<IDocumentComm>();
                        return;

                    }
                    if (comm is IApplicationComm &&
                        targetType == typeof(ISpecSystem))
                    {
                        this.AddComm<ISpecSystem>();
                        return;
                    }
                    if (comm is ITemplateGroupComm &&
                        targetType == typeof(ITemplateComm))
                    {
                        this.AddComm<ITemplateComm>();
                        return;
                    }
                    if (comm is IGuiSpecSystem || comm is IViewSpec)
                    {
                        this.AddComm<ISpecBase>();
                        return ;
                    }
                    if (targetType == typeof(IGuidComm))
                    {
                        this.AddComm<IGuidComm>();
                        return;
                    }
                    if (targetType == typeof(IAtomComm))
                    {
                        this.AddComm<IAtomComm>();
                        return;
                    }
                    if (targetType == typeof(IExpressionBase))
                    {
                        this.AddComm<IExpressionBase>();
                        return;
                    }
                    if (targetType == typeof(ICommandBase))
                    {
                        this.AddComm<ICommandBase>();
                        return;
                    }

                    // Any other comm-typed Add falls back to a creation dialog typed as ICommBase.
                    AddComm();
                    return;
                }
            }

            // continue for rest of methods
            MethodArgsPicker argspicker = new MethodArgsPicker();
            // Listeners can adjust the picker before it is bound to the method and shown.
            PreMethodArgsDialogOpen?.Invoke(this, argspicker);

            argspicker.SetMethod(comm, m.Text);
            DialogResult result = argspicker.ShowDialog();
            if (result != DialogResult.OK)
                return;

            List<object> args = argspicker.GetArgs();
            // Removes the signature suffix added when the menu was built. "Add(IAtomComm atom)"
            // becomes "Add". A "(" at position 0 is left in place.
            if (method.IndexOf("(") >= 1)
                method = method.Substring(0, method.IndexOf("("));

            object boj = CommFactory.RunMethod(comm, method, args);

            if (boj != null)
            {
                // Results are stored in a package whose name comes from the global config item
                // Debug_Name, which is created as "DebugData" if missing.
                if (!Config.Instance.HasGlobalItem("Debug_Name"))
                    Config.Instance.SetGlobalItem("Debug_Name", "DebugData");
                // The package is looked up by name on the current application and created and
                // added when the lookup gives null.
                IPackageComm package = (IPackageComm)ApplicationManager.Instance.CurrentApplication![(string)Config.Instance.GetGlobalItem("Debug_Name")];
                if (package == null)
                {
                    package = new PackageComm();
                    package.Name = (string)Config.Instance.GetGlobalItem("Debug_Name");
                    ApplicationManager.Instance.CurrentApplication!.AddPackage(package);
                }
                if (package != null)
                {
                            // Each non-null result gets its own new wrapper container, whose
                            // description records the comm and method that produced it.
                            SimpleContainerComm container = new SimpleContainerComm();
                            container.Name = "Debug Data Item";
                            container.Description = ("RunMethod:: " + comm.Name + "." + method + "(...)");
                            package.Add(container);
                            container.Add(CommFactory.ConvertToComm(boj));
                }
            }
            // Rebuilds whether or not the method returned a value, so the new debug package and
            // any side effects show up.
            RefreshTree();
        }

        /// <summary>
        /// Raises SearchWanted with the Find button as sender and the search box text. The control
        /// does not search by itself.
        /// </summary>
        private void m_searchBtn_Click(object sender, EventArgs e)
        {
            if (SearchWanted != null)
                SearchWanted(sender, m_searchTextBox.Text);
        }

        private void refreshTreeToolStripMenuItem_Click(object sender, EventArgs e)
        {
            RefreshTree();
        }
        private void toolStrip1_ItemClicked(object sender, ToolStripItemClickedEventArgs e)
        {

        }
        /// <summary>
        /// Opens the library manager without blocking, loaded from the application found by a
        /// thread-id lookup with null, cast to IMainApplicationComm.
        /// </summary>
        private void manageLibrariesToolStripMenuItem_Click(object sender, EventArgs e)
        {
            LibraryManager form = new LibraryManager();
            form.RefreshLibraries((IMainApplicationComm)ApplicationManager.Instance.GetApplicationByThreadId(null));
            form.Show();
        }

        private void collapseAllNodesToolStripMenuItem_Click(object sender, EventArgs e)
        {
            Collapse();
        }

        private void expandAllNoToolStripMenuItem_Click(object sender, EventArgs e)
        {
            ExpandAll();
        }


        /// <summary>
        /// Reached by a click and by the ShowAppliersState setter. It raises ShowAppliers with the
        /// new value before rebuilding.
        /// </summary>
        private void showStateAppliersToolStripMenuItem_CheckStateChanged(object sender, EventArgs e)
        {
            this.m_showAppliersState = this.showStateAppliersToolStripMenuItem.CheckState == CheckState.Checked;
            ShowAppliers?.Invoke(sender, this.m_showAppliersState);
            RefreshTree();
        }

        private void showDetailNameToolStripMenuItem_CheckStateChanged(object sender, EventArgs e)
        {
            this.m_showDetailName = this.showDetailNameToolStripMenuItem.CheckState == CheckState.Checked;
            RefreshTree();
        }

        private void m_jumpCombo_SelectedIndexChanged(object sender, EventArgs e)
        {


        }

        private void showSideTreesToolStripMenuItem_CheckStateChanged(object sender, EventArgs e)
        {
            this.m_showSideTrees = this.showSideTreesToolStripMenuItem.CheckState == CheckState.Checked;
            RefreshTree();
        }

        /// <summary>
        /// Reads the item's current check state into the flag and rebuilds.
        /// </summary>
        private void showSimplePropertyViewToolStripMenuItem_Click(object sender, EventArgs e)
        {
            this.m_showSimplePropertyView = this.showSimplePropertyViewToolStripMenuItem.CheckState == CheckState.Checked;
            RefreshTree();

        }
        /// <summary>
        /// Only looks up the node's comm and returns for non-containers. Nodes missing from
        /// m_nodeToComm would throw here, hence the caller's guard.
        /// </summary>
        private void refreshTreeNode(TreeNode node)
        {
            ICommBase comm = m_nodeToComm[node];// the comm

            if ((comm is IContainerComm) == false)
                return;
        }

        /// <summary>
        /// Runs before every expand, including the ones started by expandParentNodes and ExpandAll.
        /// </summary>
        private void commTree_BeforeExpand(object sender, TreeViewCancelEventArgs e)
        {
            TreeNode node = e.Node!;

            if (m_nodeToComm.ContainsKey(node))
                refreshTreeNode(node);
        }

        /// <summary>
        /// These toolbar combos and menu items do nothing beyond a full rebuild that keeps the
        /// scroll position.
        /// </summary>
        private void m_treeTypeCombo_Click(object sender, EventArgs e)
        {
            RefreshTree();
        }

        private void m_sortLayoutMethodCombo_Click(object sender, EventArgs e)
        {
            RefreshTree();
        }

        private void m_colorNodesCombo_Click(object sender, EventArgs e)
        {
            RefreshTree();
        }

        private void resetAllNodeAgesToApplicationToolStripMenuItem_Click(object sender, EventArgs e)
        {
            RefreshTree();
        }

        private void m_resetNodeAgesToNow_Click(object sender, EventArgs e)
        {
            RefreshTree();
        }

        private void m_shiowChildIndex_Click(object sender, EventArgs e)
        {
            RefreshTree();
        }

        private void m_keepAttachedToData_Click(object sender, EventArgs e)
        {
            RefreshTree();
        }
        #endregion
        #region designer
        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // Releases m_components when disposing, then lets the base class release the child
            // controls.
            if(disposing && (m_components != null))
            {
                m_components.Dispose();
            }
            base.Dispose(disposing);
        }
        #region Component Designer generated code
        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.Resources.ResourceManager resources = s_resources;
            this.commTree = new System.Windows.Forms.TreeView();
            this.openFileDialog1 = new System.Windows.Forms.OpenFileDialog();
            this.folderBrowserDialog1 = new System.Windows.Forms.FolderBrowserDialog();
            this.saveFileDialog1 = new System.Windows.Forms.SaveFileDialog();
            this.timer1 = new System.Windows.Forms.Timer(this.components);
            this.toolStrip1 = new System.Windows.Forms.ToolStrip();
            this.m_treeActionsMenu = new System.Windows.Forms.ToolStripDropDownButton();
            this.refreshTreeToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
            this.appendToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.removeToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.cutToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.copyToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.pasteToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator7 = new System.Windows.Forms.ToolStripSeparator();
            this.m_keepAttachedToData = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator8 = new System.Windows.Forms.ToolStripSeparator();
            this.manageLibrariesToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator6 = new System.Windows.Forms.ToolStripSeparator();
            this.collapseAllNodesToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.expandAllNoToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator2 = new System.Windows.Forms.ToolStripSeparator();
            this.showStateAppliersToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.showDetailNameToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.showSideTreesToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.showSimplePropertyViewToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.m_shiowChildIndex = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator3 = new System.Windows.Forms.ToolStripSeparator();
            this.m_treeTypeCombo = new System.Windows.Forms.ToolStripComboBox();
            this.m_sortLayoutMethodCombo = new System.Windows.Forms.ToolStripComboBox();
            this.m_colorNodesCombo = new System.Windows.Forms.ToolStripComboBox();
            this.toolStripSeparator4 = new System.Windows.Forms.ToolStripSeparator();
            this.m_resetNodeAgesToNow = new System.Windows.Forms.ToolStripMenuItem();
            this.m_resetAllNodeAgesToApplicationToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator5 = new System.Windows.Forms.ToolStripSeparator();
            this.m_searchLbl = new System.Windows.Forms.ToolStripLabel();
            this.m_searchTextBox = new System.Windows.Forms.ToolStripTextBox();
            this.m_searchBtn = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
            this.m_jumpCombo = new System.Windows.Forms.ToolStripComboBox();
            this.panel1 = new System.Windows.Forms.Panel();
            this.toolStrip1.SuspendLayout();
            this.panel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // commTree
            // 
            this.commTree.Dock = System.Windows.Forms.DockStyle.Fill;
            this.commTree.Location = new System.Drawing.Point(0, 0);
            this.commTree.Margin = new System.Windows.Forms.Padding(0);
            this.commTree.Name = "commTree";
            this.commTree.Size = new System.Drawing.Size(232, 101);
            this.commTree.TabIndex = 0;
            this.commTree.AfterSelect += new System.Windows.Forms.TreeViewEventHandler(this.commTree_AfterSelect);
            this.commTree.MouseUp += new System.Windows.Forms.MouseEventHandler(this.commTree_MouseUp);
            // 
            // toolStrip1
            // 
            this.toolStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.m_treeActionsMenu,
            this.toolStripSeparator5,
            this.m_searchLbl,
            this.m_searchTextBox,
            this.m_searchBtn,
            this.toolStripSeparator1,
            this.m_jumpCombo});
            this.toolStrip1.Location = new System.Drawing.Point(0, 0);
            this.toolStrip1.Name = "toolStrip1";
            this.toolStrip1.Size = new System.Drawing.Size(232, 27);
            this.toolStrip1.TabIndex = 2;
            this.toolStrip1.Text = "toolStrip1";
            this.toolStrip1.ItemClicked += new System.Windows.Forms.ToolStripItemClickedEventHandler(this.toolStrip1_ItemClicked);
            // 
            // m_treeActionsMenu
            // 
            this.m_treeActionsMenu.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.refreshTreeToolStripMenuItem,
            this.toolStripMenuItem1,
            this.toolStripSeparator7,
            this.m_keepAttachedToData,
            this.toolStripSeparator8,
            this.manageLibrariesToolStripMenuItem,
            this.toolStripSeparator6,
            this.collapseAllNodesToolStripMenuItem,
            this.expandAllNoToolStripMenuItem,
            this.toolStripSeparator2,
            this.showStateAppliersToolStripMenuItem,
            this.showDetailNameToolStripMenuItem,
            this.showSideTreesToolStripMenuItem,
            this.showSimplePropertyViewToolStripMenuItem,
            this.m_shiowChildIndex,
            this.toolStripSeparator3,
            this.m_treeTypeCombo,
            this.m_sortLayoutMethodCombo,
            this.m_colorNodesCombo,
            this.toolStripSeparator4,
            this.m_resetNodeAgesToNow,
            this.m_resetAllNodeAgesToApplicationToolStripMenuItem});
            this.m_treeActionsMenu.Image = global::Welvoro.Comm.Gui.Properties.Resources.debug_viewspec;
            this.m_treeActionsMenu.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.m_treeActionsMenu.Name = "m_treeActionsMenu";
            this.m_treeActionsMenu.Size = new System.Drawing.Size(93, 24);
            this.m_treeActionsMenu.Text = "Tree Menu";
            // 
            // refreshTreeToolStripMenuItem
            // 
            this.refreshTreeToolStripMenuItem.Name = "refreshTreeToolStripMenuItem";
            this.refreshTreeToolStripMenuItem.Size = new System.Drawing.Size(264, 22);
            this.refreshTreeToolStripMenuItem.Text = "Refresh Tree";
            this.refreshTreeToolStripMenuItem.Click += new System.EventHandler(this.refreshTreeToolStripMenuItem_Click);
            // 
            // toolStripMenuItem1
            // 
            this.toolStripMenuItem1.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.appendToolStripMenuItem,
            this.removeToolStripMenuItem,
            this.cutToolStripMenuItem,
            this.copyToolStripMenuItem,
            this.pasteToolStripMenuItem});
            this.toolStripMenuItem1.Name = "toolStripMenuItem1";
            this.toolStripMenuItem1.Size = new System.Drawing.Size(264, 22);
            this.toolStripMenuItem1.Text = "Edit Selected Item";
            // 
            // appendToolStripMenuItem
            // 
            this.appendToolStripMenuItem.Name = "appendToolStripMenuItem";
            this.appendToolStripMenuItem.Size = new System.Drawing.Size(117, 22);
            this.appendToolStripMenuItem.Text = "Append";
            // 
            // removeToolStripMenuItem
            // 
            this.removeToolStripMenuItem.Name = "removeToolStripMenuItem";
            this.removeToolStripMenuItem.Size = new System.Drawing.Size(117, 22);
            this.removeToolStripMenuItem.Text = "Remove";
            // 
            // cutToolStripMenuItem
            // 
            this.cutToolStripMenuItem.Name = "cutToolStripMenuItem";
            this.cutToolStripMenuItem.Size = new System.Drawing.Size(117, 22);
            this.cutToolStripMenuItem.Text = "Cut";
            // 
            // copyToolStripMenuItem
            // 
            this.copyToolStripMenuItem.Name = "copyToolStripMenuItem";
            this.copyToolStripMenuItem.Size = new System.Drawing.Size(117, 22);
            this.copyToolStripMenuItem.Text = "Copy";
            // 
            // pasteToolStripMenuItem
            // 
            this.pasteToolStripMenuItem.Name = "pasteToolStripMenuItem";
            this.pasteToolStripMenuItem.Size = new System.Drawing.Size(117, 22);
            this.pasteToolStripMenuItem.Text = "Paste";
            // 
            // toolStripSeparator7
            // 
            this.toolStripSeparator7.Name = "toolStripSeparator7";
            this.toolStripSeparator7.Size = new System.Drawing.Size(261, 6);
            // 
            // m_keepAttachedToData
            // 
            this.m_keepAttachedToData.Checked = true;
            this.m_keepAttachedToData.CheckOnClick = true;
            this.m_keepAttachedToData.CheckState = System.Windows.Forms.CheckState.Checked;
            this.m_keepAttachedToData.Name = "m_keepAttachedToData";
            this.m_keepAttachedToData.Size = new System.Drawing.Size(264, 22);
            this.m_keepAttachedToData.Text = "Keep Attached To Data";
            this.m_keepAttachedToData.Click += new System.EventHandler(this.m_keepAttachedToData_Click);
            // 
            // toolStripSeparator8
            // 
            this.toolStripSeparator8.Name = "toolStripSeparator8";
            this.toolStripSeparator8.Size = new System.Drawing.Size(261, 6);
            // 
            // manageLibrariesToolStripMenuItem
            // 
            this.manageLibrariesToolStripMenuItem.Name = "manageLibrariesToolStripMenuItem";
            this.manageLibrariesToolStripMenuItem.Size = new System.Drawing.Size(264, 22);
            this.manageLibrariesToolStripMenuItem.Text = "Manage Libraries";
            this.manageLibrariesToolStripMenuItem.Click += new System.EventHandler(this.manageLibrariesToolStripMenuItem_Click);
            // 
            // toolStripSeparator6
            // 
            this.toolStripSeparator6.Name = "toolStripSeparator6";
            this.toolStripSeparator6.Size = new System.Drawing.Size(261, 6);
            // 
            // collapseAllNodesToolStripMenuItem
            // 
            this.collapseAllNodesToolStripMenuItem.Name = "collapseAllNodesToolStripMenuItem";
            this.collapseAllNodesToolStripMenuItem.Size = new System.Drawing.Size(264, 22);
            this.collapseAllNodesToolStripMenuItem.Text = "Collapse All Nodes";
            this.collapseAllNodesToolStripMenuItem.Click += new System.EventHandler(this.collapseAllNodesToolStripMenuItem_Click);
            // 
            // expandAllNoToolStripMenuItem
            // 
            this.expandAllNoToolStripMenuItem.Name = "expandAllNoToolStripMenuItem";
            this.expandAllNoToolStripMenuItem.Size = new System.Drawing.Size(264, 22);
            this.expandAllNoToolStripMenuItem.Text = "Expand All Nodes";
            this.expandAllNoToolStripMenuItem.Click += new System.EventHandler(this.expandAllNoToolStripMenuItem_Click);
            // 
            // toolStripSeparator2
            // 
            this.toolStripSeparator2.Name = "toolStripSeparator2";
            this.toolStripSeparator2.Size = new System.Drawing.Size(261, 6);
            // 
            // showStateAppliersToolStripMenuItem
            // 
            this.showStateAppliersToolStripMenuItem.Checked = true;
            this.showStateAppliersToolStripMenuItem.CheckOnClick = true;
            this.showStateAppliersToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked;
            this.showStateAppliersToolStripMenuItem.Name = "showStateAppliersToolStripMenuItem";
            this.showStateAppliersToolStripMenuItem.Size = new System.Drawing.Size(264, 22);
            this.showStateAppliersToolStripMenuItem.Text = "Show State Appliers";
            this.showStateAppliersToolStripMenuItem.CheckStateChanged += new System.EventHandler(this.showStateAppliersToolStripMenuItem_CheckStateChanged);
            // 
            // showDetailNameToolStripMenuItem
            // 
            this.showDetailNameToolStripMenuItem.Checked = true;
            this.showDetailNameToolStripMenuItem.CheckOnClick = true;
            this.showDetailNameToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked;
            this.showDetailNameToolStripMenuItem.Name = "showDetailNameToolStripMenuItem";
            this.showDetailNameToolStripMenuItem.Size = new System.Drawing.Size(264, 22);
            this.showDetailNameToolStripMenuItem.Text = "Show Detail Name";
            this.showDetailNameToolStripMenuItem.CheckStateChanged += new System.EventHandler(this.showDetailNameToolStripMenuItem_CheckStateChanged);
            // 
            // showSideTreesToolStripMenuItem
            // 
            this.showSideTreesToolStripMenuItem.Checked = true;
            this.showSideTreesToolStripMenuItem.CheckOnClick = true;
            this.showSideTreesToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked;
            this.showSideTreesToolStripMenuItem.Name = "showSideTreesToolStripMenuItem";
            this.showSideTreesToolStripMenuItem.Size = new System.Drawing.Size(264, 22);
            this.showSideTreesToolStripMenuItem.Text = "Show Side Trees";
            this.showSideTreesToolStripMenuItem.CheckStateChanged += new System.EventHandler(this.showSideTreesToolStripMenuItem_CheckStateChanged);
            // 
            // showSimplePropertyViewToolStripMenuItem
            // 
            this.showSimplePropertyViewToolStripMenuItem.Checked = true;
            this.showSimplePropertyViewToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked;
            this.showSimplePropertyViewToolStripMenuItem.Name = "showSimplePropertyViewToolStripMenuItem";
            this.showSimplePropertyViewToolStripMenuItem.Size = new System.Drawing.Size(264, 22);
            this.showSimplePropertyViewToolStripMenuItem.Text = "Show Simple Property View";
            this.showSimplePropertyViewToolStripMenuItem.Click += new System.EventHandler(this.showSimplePropertyViewToolStripMenuItem_Click);
            // 
            // m_shiowChildIndex
            // 
            this.m_shiowChildIndex.Name = "m_shiowChildIndex";
            this.m_shiowChildIndex.Size = new System.Drawing.Size(264, 22);
            this.m_shiowChildIndex.Text = "Show Child Index";
            this.m_shiowChildIndex.Click += new System.EventHandler(this.m_shiowChildIndex_Click);
            // 
            // toolStripSeparator3
            // 
            this.toolStripSeparator3.Name = "toolStripSeparator3";
            this.toolStripSeparator3.Size = new System.Drawing.Size(261, 6);
            // 
            // m_treeTypeCombo
            // 
            this.m_treeTypeCombo.Items.AddRange(new object[] {
            "Standard Comm Children Layout",
            "Grouped Layout",
            "Essential Properties Layout",
            "Standard User View Layout",
            "Most Important Properties"});
            this.m_treeTypeCombo.Name = "m_treeTypeCombo";
            this.m_treeTypeCombo.Size = new System.Drawing.Size(121, 23);
            this.m_treeTypeCombo.Text = "Grouped Layout";
            this.m_treeTypeCombo.Click += new System.EventHandler(this.m_treeTypeCombo_Click);
            // 
            // m_sortLayoutMethodCombo
            // 
            this.m_sortLayoutMethodCombo.Items.AddRange(new object[] {
            "No Sorting Applied",
            "Sort by Grouped Ascending",
            "Sort by Grouped Descending",
            "Sort by Date Descending",
            "Sort by Date Ascending"});
            this.m_sortLayoutMethodCombo.Name = "m_sortLayoutMethodCombo";
            this.m_sortLayoutMethodCombo.Size = new System.Drawing.Size(121, 23);
            this.m_sortLayoutMethodCombo.Text = "No Sorting Applied";
            this.m_sortLayoutMethodCombo.Click += new System.EventHandler(this.m_sortLayoutMethodCombo_Click);
            // 
            // m_colorNodesCombo
            // 
            this.m_colorNodesCombo.Items.AddRange(new object[] {
            "Use Default Coloring",
            "Color Nodes By Age Max 10 Minutes",
            "Color Nodes By Age Max 5 Minutes",
            "Color Nodes By Age Max 1 Minutes"});
            this.m_colorNodesCombo.Name = "m_colorNodesCombo";
            this.m_colorNodesCombo.Size = new System.Drawing.Size(121, 23);
            this.m_colorNodesCombo.Text = "Use Default Coloring";
            this.m_colorNodesCombo.Click += new System.EventHandler(this.m_colorNodesCombo_Click);
            // 
            // toolStripSeparator4
            // 
            this.toolStripSeparator4.Name = "toolStripSeparator4";
            this.toolStripSeparator4.Size = new System.Drawing.Size(261, 6);
            // 
            // m_resetNodeAgesToNow
            // 
            this.m_resetNodeAgesToNow.Name = "m_resetNodeAgesToNow";
            this.m_resetNodeAgesToNow.Size = new System.Drawing.Size(264, 22);
            this.m_resetNodeAgesToNow.Text = "Reset All Node Ages To Now";
            this.m_resetNodeAgesToNow.Click += new System.EventHandler(this.m_resetNodeAgesToNow_Click);
            // 
            // m_resetAllNodeAgesToApplicationToolStripMenuItem
            // 
            this.m_resetAllNodeAgesToApplicationToolStripMenuItem.Name = "m_resetAllNodeAgesToApplicationToolStripMenuItem";
            this.m_resetAllNodeAgesToApplicationToolStripMenuItem.Size = new System.Drawing.Size(264, 22);
            this.m_resetAllNodeAgesToApplicationToolStripMenuItem.Text = "Reset All Node Ages To Application ";
            this.m_resetAllNodeAgesToApplicationToolStripMenuItem.Click += new System.EventHandler(this.resetAllNodeAgesToApplicationToolStripMenuItem_Click);
            // 
            // toolStripSeparator5
            // 
            this.toolStripSeparator5.Name = "toolStripSeparator5";
            this.toolStripSeparator5.Size = new System.Drawing.Size(6, 27);
            // 
            // m_searchLbl
            // 
            this.m_searchLbl.Name = "m_searchLbl";
            this.m_searchLbl.Size = new System.Drawing.Size(45, 24);
            this.m_searchLbl.Text = "Search:";
            // 
            // m_searchTextBox
            // 
            this.m_searchTextBox.Name = "m_searchTextBox";
            this.m_searchTextBox.Size = new System.Drawing.Size(100, 23);
            // 
            // m_searchBtn
            // 
            this.m_searchBtn.BackColor = System.Drawing.SystemColors.ControlLight;
            this.m_searchBtn.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            this.m_searchBtn.Image = ((System.Drawing.Image)(resources.GetObject("m_searchBtn.Image")));
            this.m_searchBtn.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.m_searchBtn.Name = "m_searchBtn";
            this.m_searchBtn.Size = new System.Drawing.Size(34, 19);
            this.m_searchBtn.Text = "Find";
            this.m_searchBtn.TextImageRelation = System.Windows.Forms.TextImageRelation.Overlay;
            this.m_searchBtn.Click += new System.EventHandler(this.m_searchBtn_Click);
            // 
            // toolStripSeparator1
            // 
            this.toolStripSeparator1.Name = "toolStripSeparator1";
            this.toolStripSeparator1.Size = new System.Drawing.Size(6, 25);
            // 
            // m_jumpCombo
            // 
            this.m_jumpCombo.Items.AddRange(new object[] {
            "Current Root Document",
            "Current Package",
            "Application Root Spec",
            "Current Editor Dialog View",
            "Open All Visible Controls"});
            this.m_jumpCombo.Name = "m_jumpCombo";
            this.m_jumpCombo.Size = new System.Drawing.Size(121, 23);
            this.m_jumpCombo.Text = "Jump To";
            this.m_jumpCombo.SelectedIndexChanged += new System.EventHandler(this.m_jumpCombo_SelectedIndexChanged);
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.commTree);
            this.panel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panel1.Location = new System.Drawing.Point(0, 27);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(232, 101);
            this.panel1.TabIndex = 3;
            // 
            // CommTreeCtrl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.Controls.Add(this.panel1);
            this.Controls.Add(this.toolStrip1);
            this.Name = "CommTreeCtrl";
            this.Size = new System.Drawing.Size(232, 128);
            this.toolStrip1.ResumeLayout(false);
            this.toolStrip1.PerformLayout();
            this.panel1.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        #endregion

        private System.ComponentModel.IContainer m_components = null!;
        private System.Windows.Forms.TreeView commTree;
        private System.Windows.Forms.SaveFileDialog saveFileDialog1;
        private System.Windows.Forms.OpenFileDialog openFileDialog1;
        private System.Windows.Forms.FolderBrowserDialog folderBrowserDialog1;
        private System.Windows.Forms.Timer timer1;
        private ToolStrip toolStrip1;
        /// <summary>
        /// Owns timer1, which is created with this container in InitializeComponent.
        /// </summary>
        private System.ComponentModel.IContainer components;
        private ToolStripLabel m_searchLbl;
        private ToolStripTextBox m_searchTextBox;
        private ToolStripButton m_searchBtn;

        private System.Windows.Forms.ToolStripSeparator toolStripSeparator5;
        private System.Windows.Forms.ToolStripDropDownButton m_treeActionsMenu;
        private System.Windows.Forms.ToolStripMenuItem refreshTreeToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem toolStripMenuItem1;
        private System.Windows.Forms.ToolStripMenuItem appendToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem removeToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem cutToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem copyToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem pasteToolStripMenuItem;

        private System.Windows.Forms.ToolStripMenuItem manageLibrariesToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem collapseAllNodesToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem expandAllNoToolStripMenuItem;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator1;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator2;
        private System.Windows.Forms.ToolStripMenuItem showStateAppliersToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem showDetailNameToolStripMenuItem;
        private System.Windows.Forms.ToolStripComboBox m_jumpCombo;
        private System.Windows.Forms.ToolStripMenuItem showSideTreesToolStripMenuItem;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.ToolStripMenuItem showSimplePropertyViewToolStripMenuItem;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator3;
        private System.Windows.Forms.ToolStripComboBox m_treeTypeCombo;
        private System.Windows.Forms.ToolStripComboBox m_sortLayoutMethodCombo;
        private System.Windows.Forms.ToolStripComboBox m_colorNodesCombo;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator4;
        private System.Windows.Forms.ToolStripMenuItem m_resetNodeAgesToNow;
        private System.Windows.Forms.ToolStripMenuItem m_resetAllNodeAgesToApplicationToolStripMenuItem;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator7;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator6;
        private System.Windows.Forms.ToolStripMenuItem m_shiowChildIndex;
        private System.Windows.Forms.ToolStripMenuItem m_keepAttachedToData;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator8;
        #endregion
        /// <summary>
        /// Static, so it is set up before the first constructor runs InitializeComponent, which
        /// reads the search button image from it.
        /// </summary>
        private static readonly System.ComponentModel.ComponentResourceManager s_resources = new System.ComponentModel.ComponentResourceManager(typeof(CommTreeCtrl));
    }
}
