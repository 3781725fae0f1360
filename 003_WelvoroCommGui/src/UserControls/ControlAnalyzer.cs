/*
 * Builds a debugging panel that shows a spec hierarchy and a live WinForms control hierarchy side
 * by side, with a summary text box and a PropertyGrid below them. Rebuild sets the root spec and
 * the application that supplies the icons, so it must run before the first tree refresh. A
 * spec-tree selection goes to SetSelectedObj, which rebuilds the spec tree and, for objects that
 * are neither proxies nor specs, hands them to SetSelectedControl. SetSelectedControl reuses or
 * rebuilds the control tree, marks the chosen node and highlights the owning spec node. Paired
 * dictionaries map nodes to objects in both directions. The AfterSelect handlers are detached
 * while nodes are selected from code, so these methods do not re-enter themselves.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Gui.Extensions;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.ViewSpecs;
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Runtime.ExceptionServices;
using System.Text;
using System.Windows.Forms;
using System.Windows.Forms.Design;

namespace Welvoro.Comm.Gui.UserControls
{
    public class ControlAnalyzer : UserControl
    {
        /// <summary>
        /// List of images to use, this list gets used as a mapping structure for ImageIndex
        /// 0 - debug_action.png
        /// 1 - debug_applibrary.png
        /// 2 - debug_atom.png
        /// 3 - debug_container.png
        /// 4 - debug_greenplus.png
        /// 5 - debug_guisystem.png
        /// 6 - debug_libraries.png
        /// 7 - debug_lock.png
        /// 8 - debug_message.png
        /// 9 - debug_puzzle.png
        /// 10 - debug_rootview.png
        /// 11 - debug_system.png
        /// 12 - debug_trigger.png
        /// 13 - debug_viewspec.png
        /// 14 - debug_module.png
        /// 15 - debug_register.png
        /// 16 - debug_green_square.png
        /// 17 - debug_clock.png
        /// 18 - debug_edit.png
        /// 19 - debug_error.png
        /// 20 - debug_world.png
        /// 21 - debug_config.png
        /// 22 - debug_folderminus.png
        /// 23 - debug_folderplus.png
        /// 24 - debug_scale.png
        /// 25 - debug_expression.png
        /// 26 - debug_profile.png
        /// 27 - debug_preference.png
        /// 28 - debug_package.png
        /// 29 - debug_alert.png
        /// </summary>

        private System.ComponentModel.IContainer components;
        /// <summary>
        /// The designer layout puts both trees in the top half of the horizontal split, with the
        /// spec tree on the left, and puts the summary and the property grid in the bottom half.
        /// </summary>
        private SplitContainer m_splitContainer1;
        private SplitContainer m_splitContainer2;
        private TreeView m_viewSpecTree;
        private TreeView m_controlTree;
        private PropertyGrid m_controlPropGrid;
        private SplitContainer m_splitContainer3;
        private TextBox m_summary;

        /// <summary>
        /// Read by refreshControlTree to pick the hierarchy it shows, so SetSelectedControl assigns
        /// it before it rebuilds that tree.
        /// </summary>
        private Object m_currentSelectedControl = null;
        /// <summary>
        /// Compared in SetSelectedObj, so selecting the same object again refreshes only the
        /// summary.
        /// </summary>
        private Object m_currentSelectedObject = null;

        /// <summary>
        /// The spec tree is rooted at the top-most view-spec ancestor of this value; selecting any
        /// ICommBase replaces it.
        /// </summary>
        private ICommBase m_mainSpec;

        /// <summary>
        /// Spec-tree node to shown object; getViewSpecTreeNode registers every node it creates, so
        /// the AfterSelect lookup finds each node.
        /// </summary>
        private Dictionary<TreeNode, object> m_treeNodeMap;
        /// <summary>
        /// Inverse of m_treeNodeMap, cleared on each spec-tree rebuild so it only resolves to nodes
        /// in the current tree.
        /// </summary>
        private Dictionary<object, TreeNode> m_objectMap;
        /// <summary>
        /// Control to its control-tree node; a later node for the same control overwrites the
        /// entry.
        /// </summary>
        private Dictionary<object, TreeNode> m_controlMap;
        /// <summary>
        /// Control-tree node to its control; used by AfterSelect and to restore the previously
        /// marked node.
        /// </summary>
        private Dictionary<TreeNode, object> m_controlTreeNodeMap;
        /// <summary>
        /// Raw control, container, grouping control or label mapped back to the view spec whose
        /// proxy owns it; it is filled while the spec tree is built and is not cleared on a
        /// rebuild.
        /// </summary>
        private Dictionary<object, IViewSpec> m_assocViewSpec;

        /// <summary>
        /// Supplies the icon images; Rebuild refreshes it from the spec's current context on every
        /// call.
        /// </summary>
        private IApplicationComm m_applicationComm;

        private ImageList m_icons;

        /// <summary>
        /// Control-tree node last painted red with the alert icon; SetSelectedControl restores its
        /// normal look before marking the next node.
        /// </summary>
        private TreeNode m_last;
        /// <summary>
        /// Spec node last painted red; it is reset to the tree background when another spec node is
        /// highlighted.
        /// </summary>
        private TreeNode m_lastHighlightedViewSpecNode;

        public ControlAnalyzer()
        {
            m_treeNodeMap = new Dictionary<TreeNode, object>();
            m_objectMap = new Dictionary<object, TreeNode>();
            m_controlMap = new Dictionary<object, TreeNode>();
            m_controlTreeNodeMap = new Dictionary<TreeNode, object>();
            m_icons = new ImageList();
            InitializeComponent();
            this.m_viewSpecTree.FullRowSelect = true;
            this.m_controlTree.FullRowSelect = true;
            // Index 16 is the green square in the icon order loaded by updateImages.
            this.m_controlTree.SelectedImageIndex = 16;
            this.m_controlTree.HotTracking = true;
            // With HideSelection set, the red back colour from SetSelectedControl is what keeps
            // the chosen node visible when the tree loses focus.
            this.m_controlTree.HideSelection = true;
            this.m_assocViewSpec = new Dictionary<object, IViewSpec>();

            this.ResumeLayout();
        }

        /// <summary>
        /// Replaces the shown hierarchy only when a different spec arrives. The same spec again
        /// only refreshes the application reference and leaves both trees and the selection as they
        /// are.
        /// </summary>
        public void Rebuild(ICommBase spec)
        {
            this.SuspendLayout();
            m_applicationComm = spec.CurrentContext.CurrentApplication;
            if (m_mainSpec != spec)
            {
                // The control tree is emptied so the next control selection rebuilds it from
                // scratch.
                this.m_controlTree.Nodes.Clear();
                m_mainSpec = spec;
                RefreshTree();
                SetSelectedObj(spec);
            }
            this.ResumeLayout();
        }

        /// <summary>
        /// The node is resolved through m_treeNodeMap, so proxies, raw controls and labels shown
        /// under a spec are selectable like specs.
        /// </summary>
        private void m_viewSpecTree_AfterSelect(object sender, TreeViewEventArgs e)
        {
            if (m_viewSpecTree.SelectedNode != null)
            {
                SetSelectedObj(m_treeNodeMap[m_viewSpecTree.SelectedNode]);
            }
        }

        /// <summary>
        /// Selecting in the control tree changes only the control side and leaves
        /// m_currentSelectedObject untouched.
        /// </summary>
        private void m_controlTree_AfterSelect(object sender, TreeViewEventArgs e)
        {
            if (m_controlTree.SelectedNode != null)
            {
                SetSelectedControl(m_controlTreeNodeMap[m_controlTree.SelectedNode]);
            }
        }

        /// <summary>
        /// Picks one description by type, testing in order: proxy, view spec, then plain control;
        /// any other object leaves the box empty. The proxy's detail lines are joined with CRLF,
        /// while the view spec's detail is turned into an array and passed to new string, so it is
        /// a character sequence.
        /// </summary>
        protected void refreshSummary(Object obj)
        {
            m_summary.Clear();

            string summary = string.Empty;
            if (obj is IControlProxy)
            {
                summary += string.Join("\r\n", ((IControlProxy)obj).GetAnalysisDetail().ToArray());
            } else if (obj is IViewSpec)
            {
                summary += new string(((IViewSpec)obj).GetAnalysisDetail(((IViewSpec)obj).CurrentContext).ToArray());
            } else if (obj is Control)
            {
                Control con = (Control)obj;

                summary += string.Format("Pref: {0}, {1}\r\n", con.PreferredSize.Width, con.PreferredSize.Height);
                summary += string.Format("Client: {0}\r\n", ((Control)obj).ClientRectangle);

                // A control inside a grid shows its cell, for example column 1 spanning 2 gives
                // "Col: 1, : ColSpan2". Because of the else, a TableLayoutPanel nested in another
                // one shows its cell and not its own column and row styles.
                if (con.Parent is TableLayoutPanel)
                {
                    TableLayoutPanel tlp = (TableLayoutPanel)con.Parent;
                	summary += string.Format("Col: {0}, : ColSpan{1}\r\n", tlp.GetColumn(con), tlp.GetColumnSpan(con));
                	summary += string.Format("Row: {0}, RowSpan: {1}\r\n", tlp.GetRow(con), tlp.GetRowSpan(con));
                }
                else if (con is TableLayoutPanel)
                {
                    TableLayoutPanel tlp = (TableLayoutPanel)con;
                    summary += "ColInfo:\r\n";
                    for (int ix = 0; ix < tlp.ColumnStyles.Count; ix++)
                        summary += $"{ix} - {tlp.ColumnStyles[ix].SizeType.ToString()} - {tlp.ColumnStyles[ix].Width}\r\n";
                    summary += "RowInfo:\r\n";
                    for (int ix = 0; ix < tlp.RowStyles.Count; ix++)
                        summary += $"{ix} - {tlp.RowStyles[ix].SizeType.ToString()} - {tlp.RowStyles[ix].Height}\r\n";
                }

                // The spec link exists only for controls reached through a proxy while the spec
                // tree was built.
                if (m_assocViewSpec.ContainsKey(obj))
                {
                    IViewSpec viewSpec = m_assocViewSpec[obj];
                    summary += "ViewSpec: " + viewSpec.Name + " at " + viewSpec.Path + "\r\n";
                }
            }

            m_summary.WordWrap = true;
            m_summary.Text = summary;
        }

        /// <summary>
        /// Detaches the spec-tree handler first, because setting SelectedNode below would otherwise
        /// fire AfterSelect and call this method again.
        /// </summary>
        public void SetSelectedObj(object obj)
        {
            refreshSummary(obj);
            m_viewSpecTree.AfterSelect -= m_viewSpecTree_AfterSelect;
            if (m_currentSelectedObject != obj)
            {
                // Selecting a spec re-roots the tree through RefreshTree at that spec's top-most
                // view-spec ancestor.
                if (obj is ICommBase)
                    m_mainSpec = (ICommBase)obj;

                expandViewSpecParentNodes(obj);

                m_currentSelectedObject = obj;
                // A new object selection drops the previous control, so refreshControlTree does
                // nothing until a control is chosen again.
                m_currentSelectedControl = null;
                RefreshTree();

                // After the rebuild, m_objectMap holds only the new nodes, so this expands the
                // path to the freshly created node.
                expandViewSpecParentNodes(obj);

                m_controlPropGrid.SelectedObject = m_currentSelectedObject;
                if (m_objectMap.ContainsKey(obj))
                    m_viewSpecTree.SelectedNode = m_objectMap[obj];
                // Proxies and specs have no place in the control tree; raw controls, containers
                // and labels are mirrored there as well.
                if (!(obj is IControlProxy) && !(obj is ICommBase))
                {
                    SetSelectedControl(obj);
                }
            }
            m_viewSpecTree.AfterSelect += m_viewSpecTree_AfterSelect;
        }

        /// <summary>
        /// Both handlers are detached because this method sets SelectedNode in both trees from
        /// code.
        /// </summary>
        public void SetSelectedControl(object con)
        {
            m_viewSpecTree.AfterSelect -= m_viewSpecTree_AfterSelect;
            m_controlTree.AfterSelect -= m_controlTree_AfterSelect;

            // m_last came from the control tree's SelectedNode, so its control is in
            // m_controlTreeNodeMap; refreshNode puts back the control's own colours and icon.
            if (m_last != null)
                refreshNode(ref m_last, m_controlTreeNodeMap[m_last]);

            m_currentSelectedControl = con;
            // Runs after the field assignment above, because refreshControlTree decides from
            // m_currentSelectedControl whether to rebuild.
            refreshControlTree();
            
            m_controlPropGrid.SelectedObject = con;
            expandControlParentNodes(con);
            if (m_controlMap.ContainsKey(con))
            {
                m_controlMap[con].BackColor = Color.Red;
                m_controlMap[con].ForeColor = Color.White;
                m_controlTree.SelectedNode = m_controlMap[con];
            }
            // Index 29 is the alert icon; refreshNode replaces it with the type icon when the next
            // control is selected.
            m_controlTree.SelectedNode.ImageIndex = 29;
            m_controlTree.SelectedNode.SelectedImageIndex = 29;
            m_last = m_controlTree.SelectedNode;
            m_currentSelectedControl = con;
            
            //highlight the associated viewspec
            if (m_assocViewSpec.ContainsKey(con) && m_objectMap.ContainsKey(m_assocViewSpec[con]))
            {
                TreeNode tn = m_objectMap[m_assocViewSpec[con]];
                // Expanding shows the proxy and raw-control children under the owning spec.
                tn.Expand();
                tn.BackColor = Color.Red;
                if (m_lastHighlightedViewSpecNode != null)
                    m_lastHighlightedViewSpecNode.BackColor = m_viewSpecTree.BackColor;
                m_lastHighlightedViewSpecNode = tn;
            }

            m_viewSpecTree.AfterSelect += m_viewSpecTree_AfterSelect;
            m_controlTree.AfterSelect += m_controlTree_AfterSelect;
            // Written last so the summary can include the spec link for a control.
            refreshSummary(con);
        }

        public Object GetSelectedObj()
        {
            return m_currentSelectedObject;
        }

        /// <summary>
        /// Rebuilds only the spec tree; the control tree is rebuilt on demand by
        /// SetSelectedControl.
        /// </summary>
        public void RefreshTree()
        {
            refreshViewSpecTree();
        }

        #region ViewSpecTree
        /// <summary>
        /// updateImages runs before any node is created so that the ImageList is attached when icon
        /// indexes are assigned. Both node maps are cleared together with the nodes, so stale nodes
        /// cannot be resolved afterwards.
        /// </summary>
        private void refreshViewSpecTree()
        {
            m_viewSpecTree.BeginUpdate();
            m_controlTree.BeginUpdate();
            updateImages();
            m_viewSpecTree.Nodes.Clear();
            m_treeNodeMap.Clear();
            m_objectMap.Clear();
            if (m_mainSpec != null)
            {
                ICommBase comm = getTopViewSpec(m_mainSpec);
                if (comm != null)
                {
                    // The top spec itself gets no node; populateViewSpecTree makes its children
                    // the top-level nodes.
                    populateViewSpecTree(comm, m_viewSpecTree.Nodes);
                }
            }
            m_viewSpecTree.EndUpdate();
            m_controlTree.EndUpdate();
        }

        private void refreshControlTree()
        {
            m_controlTree.BeginUpdate();
            if (m_currentSelectedControl != null && !(m_currentSelectedControl is ICommBase) )
            {
                // The tree is rebuilt only when the control belongs to a hierarchy not yet shown,
                // so moving within one window keeps the existing nodes. m_controlMap is never
                // cleared, so an entry whose node has left the tree also counts as not shown.
                if (!m_controlMap.ContainsKey(m_currentSelectedControl) || m_controlMap[m_currentSelectedControl].TreeView != m_controlTree || m_controlTree.Nodes.Count == 0)
                {
                    m_controlTree.Nodes.Clear();
                    // The root is the outermost ancestor, for example the form, so the whole
                    // window is listed. getControlTreeNode registers that root and
                    // populateControlTree registers every descendant.
                    var top_con = getTopControl(m_currentSelectedControl);
                    var node = getControlTreeNode(top_con);
                    m_controlTree.Nodes.Add(node);
                    populateControlTree(top_con, node.Nodes);
                }
                // This also runs when the tree was reused, so a control deeper in the same window
                // still gets its path expanded.
                expandControlParentNodes(m_currentSelectedControl);
            }
            m_controlTree.EndUpdate();
        }

        /// <summary>
        /// Gets a TreeNode based on a ICommBase
        /// </summary>
        /// <param name="comm"></param>
        /// <returns></returns>
        private TreeNode getViewSpecTreeNode(ICommBase comm)
        {
            int image = this.getImageIndex(comm);
            // Selected image 2 is the atom icon; the normal image comes from the object's type.
            TreeNode node = new TreeNode(comm.ToString(), image, 2);
            m_treeNodeMap[node] = comm;
            m_objectMap[comm] = node;
            if (comm is IViewSpec)
            {
                IViewSpec viewSpec = (IViewSpec)comm;
                // Linker specs get no proxy children. Other specs with a proxy get a proxy node,
                // and under it one node for each distinct raw control, container, grouping control
                // and label.
                if (!(viewSpec is ILinkerViewSpec ) && viewSpec.ControlProxy != null)
                {
                    var im = getImageIndex(viewSpec.ControlProxy);
                    TreeNode n = new TreeNode(viewSpec.ControlProxy.GetType().Name, im, im);
                    node.Nodes.Add(n);
                    m_treeNodeMap[n] = viewSpec.ControlProxy;
                    m_objectMap[viewSpec.ControlProxy] = n;
                    if (viewSpec.ControlProxy.RawControl != null)
                    {
                        var im2 = getImageIndex(viewSpec.ControlProxy.RawControl);
                        TreeNode n2 = new TreeNode("Control:" + viewSpec.ControlProxy.RawControl.GetType().Name, im2, im2);
                        n.Nodes.Add(n2);
                        // Each raw part is recorded against its owning spec so that selecting the
                        // control later can highlight this spec.
                        m_assocViewSpec[viewSpec.ControlProxy.RawControl] = viewSpec;
                        m_treeNodeMap[n2] = viewSpec.ControlProxy.RawControl;
                        m_objectMap[viewSpec.ControlProxy.RawControl] = n2;
                    }
                    // The container is skipped when it is the same object as the raw control; for
                    // example, a proxy whose control is also its container yields only the
                    // "Control:" node, and m_objectMap keeps that single entry.
                    if (viewSpec.ControlProxy.RawContainerControl != null && viewSpec.ControlProxy.RawControl != viewSpec.ControlProxy.RawContainerControl)
                    {
                        var im2 = getImageIndex(viewSpec.ControlProxy.RawContainerControl);
                        TreeNode n2 = new TreeNode("Container:" + viewSpec.ControlProxy.RawContainerControl.GetType().Name, im2, im2);
                        n.Nodes.Add(n2);
                        m_assocViewSpec[viewSpec.ControlProxy.RawContainerControl] = viewSpec;
                        m_treeNodeMap[n2] = viewSpec.ControlProxy.RawContainerControl;
                        m_objectMap[viewSpec.ControlProxy.RawContainerControl] = n2;
                    }
                    // The grouping control is skipped when it equals either the raw control or the
                    // container, for the same reason.
                    if (viewSpec.ControlProxy.RawGroupingControl != null && viewSpec.ControlProxy.RawControl != viewSpec.ControlProxy.RawGroupingControl && viewSpec.ControlProxy.RawContainerControl != viewSpec.ControlProxy.RawGroupingControl)
                    {
                        var im2 = getImageIndex(viewSpec.ControlProxy.RawGroupingControl);
                        TreeNode n2 = new TreeNode("Grouping:" + viewSpec.ControlProxy.RawGroupingControl.GetType().Name, im2, im2);
                        n.Nodes.Add(n2);
                        m_assocViewSpec[viewSpec.ControlProxy.RawGroupingControl] = viewSpec;
                        m_treeNodeMap[n2] = viewSpec.ControlProxy.RawGroupingControl;
                        m_objectMap[viewSpec.ControlProxy.RawGroupingControl] = n2;
                    }
                    if (viewSpec.ControlProxy.RawLabel != null)
                    {
                        var im2 = getImageIndex(viewSpec.ControlProxy.RawLabel);
                        // The caption uses the label's text and not its type name.
                        TreeNode n2 = new TreeNode("Label:" + ((Label)viewSpec.ControlProxy.RawLabel).Text, im2, im2);
                        n.Nodes.Add(n2);
                        m_assocViewSpec[viewSpec.ControlProxy.RawLabel] = viewSpec;
                        m_treeNodeMap[n2] = viewSpec.ControlProxy.RawLabel;
                        m_objectMap[viewSpec.ControlProxy.RawLabel] = n2;
                    }
                }
            }
            return node;
        }

        /// <summary>
        /// Recurses depth-first; only IContainerComm objects have children, so any other spec ends
        /// its branch.
        /// </summary>
        private void populateViewSpecTree(ICommBase comm, TreeNodeCollection nodes)
        {
            if (!(comm is IContainerComm))
            {
                return;
            }
            else
            {
                IContainerComm container = (IContainerComm)comm;
                foreach (ICommBase com in container)
                {
                    TreeNode n = getViewSpecTreeNode(com);
                    nodes.Add(n);
                    populateViewSpecTree(com, n.Nodes);
                }
            }
        }

        /// <summary>
        /// Expands the object's node and every ancestor up to the root; objects with no node in the
        /// current tree are ignored.
        /// </summary>
        private void expandViewSpecParentNodes(Object obj)
        {
            if (m_objectMap.ContainsKey(obj))
            {
                TreeNode curNode = m_objectMap[obj];
                do
                {
                    curNode.Expand();
                    curNode = curNode.Parent;
                } while (curNode != null);
            }
        }

        /// <summary>
        /// Same walk for the control tree, starting from the node recorded in m_controlMap.
        /// </summary>
        private void expandControlParentNodes(Object obj)
        {
            if (m_controlMap.ContainsKey(obj))
            {
                TreeNode curNode = m_controlMap[obj];
                do
                {
                    curNode.Expand();
                    curNode = curNode.Parent;
                } while (curNode != null);
            }
        }
        #endregion ViewSpecTree
        #region ControlTree

        /// <summary>
        /// The ToolStrip test comes first because a ToolStrip is also a Control, and its items are
        /// reached through Items and not through Controls.
        /// </summary>
        private void populateControlTree(object con, TreeNodeCollection nodes)
        {
            if (con is ToolStrip)
            {
                ToolStrip strip = (ToolStrip)con;
                foreach (ToolStripItem tsi in strip.Items)
                {
                    TreeNode n = getControlTreeNode(tsi);
                    nodes.Add(n);
                    populateControlTree(tsi, n.Nodes);
                }
            } else if (con is Control)
            {
                Control control = (Control)con;
                foreach (Control c in control.Controls)
                {
                    TreeNode n = getControlTreeNode(c);
                    nodes.Add(n);
                    populateControlTree(c, n.Nodes);
                }
            } else if (con is System.ComponentModel.Component && ((System.ComponentModel.Component)con).Container != null)
            {
                System.ComponentModel.Component component = (System.ComponentModel.Component)con;
                foreach (System.ComponentModel.Component c in component.Container.Components)
                {
                    TreeNode n = getControlTreeNode(c);
                    nodes.Add(n);
                    if (c is Control)
                        populateControlTree(c, n.Nodes);
                }
            }
        }

        /// <summary>
        /// Control nodes copy the control's own back and fore colours, so the tree mirrors the
        /// form's look; other objects get black on white.
        /// </summary>
        private void refreshNode(ref TreeNode node, object con)
        {
            if (con is Control)
            {
                node.BackColor = ((Control)con).BackColor;
                node.ForeColor = ((Control)con).ForeColor;
            }
            else
            {
                node.BackColor = Color.White;
                node.ForeColor = Color.Black;
            }
            var image = getImageIndex(con);
            node.ImageIndex = image;
            node.SelectedImageIndex = image;
            node.ToolTipText = getControlToolTip(con);
            node.Text = getControlNameString(con);
        }

        private string getControlToolTip(object con)
        {
            StringBuilder sb = new StringBuilder();
            
            return sb.ToString();
        }

        /// <summary>
        /// Builds the caption from the type name plus any text, name and string tag; a Button with
        /// Text "OK", Name "ok" and Tag "x" gives: Button (OK) "ok"  - x, with two spaces before
        /// the dash.
        /// </summary>
        private string getControlNameString(object con)
        {
            string ret = con.GetType().Name;
            if (con is Control)
            {
                Control c = (Control)con;
                if (!string.IsNullOrEmpty(c.Text))
                    ret += " (" + c.Text + ")";
                if (!string.IsNullOrEmpty(c.Name))
                    ret += " \"" + c.Name + "\" ";
                if (c.Tag is string && !String.IsNullOrEmpty((string)c.Tag))
                    ret += " - " + (string)c.Tag;
            }
            return ret;
        }

        /// <summary>
        /// Registers the node in both maps, so the AfterSelect lookup and the highlight in
        /// SetSelectedControl find it.
        /// </summary>
        private TreeNode getControlTreeNode(object con)
        {
            TreeNode node = new TreeNode();
            refreshNode(ref node, con);
            m_controlTreeNodeMap[node] = con;
            m_controlMap[con] = node;
            return node;
        }

        /// <summary>
        /// Climbs until getNextParent returns null; an object without a parent is its own top.
        /// </summary>
        private object getTopControl(object control)
        {
           
            object ret = control;
            object parent = getNextParent(control);
            while (parent != null)
            {
                ret = parent;
                parent = getNextParent(parent);
            }
            return ret;
        }

        /// <summary>
        /// A ToolStripItem prefers the strip that currently hosts it, then its owning item, then
        /// its owner strip. Objects that are neither menu items, strip items nor parented controls
        /// end the climb.
        /// </summary>
        private object getNextParent(object control)
        {
            if (control is MenuItem)
                return ((MenuItem)control).Parent;
            if (control is ToolStripItem)
            {
                ToolStripItem tsi = (ToolStripItem)control;
                if (tsi.GetCurrentParent() != null)
                    return tsi.GetCurrentParent();
                if (tsi.OwnerItem != null)
                    return tsi.OwnerItem;
                return tsi.Owner;
            }
            if (control is Control)
            {
                Control c = (Control)control;
                if (c.Parent != null)
                    return c.Parent;
            }
            return null;
        }
        #endregion ControlTree

        /// <summary>
        /// Gets the root most ICommBaseWithView Spec
        /// </summary>
        /// <param name="spec"></param>
        /// <returns></returns>
        private ICommBase getTopViewSpec(ICommBase spec)
        {
            ICommBase ret = spec;
            while (ret.Parent is IViewSpec)
                ret = ret.Parent;
            return ret;
        }

        /// <summary>
        /// Loads the icons only once, while the list is empty. The add order fixes the indexes used
        /// in getImageIndex and in the list documented above, so both must change together.
        /// </summary>
        private void updateImages()
        {
            if ( m_icons.Images.Count == 0)
            {
                m_icons.Images.Add(m_applicationComm.GetResourceAsImage("debug_action.png"));
                m_icons.Images.Add(m_applicationComm.GetResourceAsImage("debug_applibrary.png"));
                m_icons.Images.Add(m_applicationComm.GetResourceAsImage("debug_atom.png"));
                m_icons.Images.Add(m_applicationComm.GetResourceAsImage("debug_container.png"));
                m_icons.Images.Add(m_applicationComm.GetResourceAsImage("debug_greenplus.png"));
                m_icons.Images.Add(m_applicationComm.GetResourceAsImage("debug_guisystem.png"));
                m_icons.Images.Add(m_applicationComm.GetResourceAsImage("debug_libraries.png"));
                m_icons.Images.Add(m_applicationComm.GetResourceAsImage("debug_lock.png"));
                m_icons.Images.Add(m_applicationComm.GetResourceAsImage("debug_message.png"));
                m_icons.Images.Add(m_applicationComm.GetResourceAsImage("debug_puzzle.png"));
                m_icons.Images.Add(m_applicationComm.GetResourceAsImage("debug_rootview.png"));
                m_icons.Images.Add(m_applicationComm.GetResourceAsImage("debug_system.png"));
                m_icons.Images.Add(m_applicationComm.GetResourceAsImage("debug_trigger.png"));
                m_icons.Images.Add(m_applicationComm.GetResourceAsImage("debug_viewspec.png"));
                m_icons.Images.Add(m_applicationComm.GetResourceAsImage("debug_module.png"));
                m_icons.Images.Add(m_applicationComm.GetResourceAsImage("debug_register.png"));
                m_icons.Images.Add(m_applicationComm.GetResourceAsImage("debug_green_square.png"));
                m_icons.Images.Add(m_applicationComm.GetResourceAsImage("debug_clock.png"));
                m_icons.Images.Add(m_applicationComm.GetResourceAsImage("debug_edit.png"));
                m_icons.Images.Add(m_applicationComm.GetResourceAsImage("debug_error.png"));
                m_icons.Images.Add(m_applicationComm.GetResourceAsImage("debug_world.png"));
                m_icons.Images.Add(m_applicationComm.GetResourceAsImage("debug_config.png"));
                m_icons.Images.Add(m_applicationComm.GetResourceAsImage("debug_folderminus.png"));
                m_icons.Images.Add(m_applicationComm.GetResourceAsImage("debug_folderplus.png"));
                m_icons.Images.Add(m_applicationComm.GetResourceAsImage("debug_scale.png"));
                m_icons.Images.Add(m_applicationComm.GetResourceAsImage("debug_expression.png"));
                m_icons.Images.Add(m_applicationComm.GetResourceAsImage("debug_profile.png"));
                m_icons.Images.Add(m_applicationComm.GetResourceAsImage("debug_preference.png"));
                m_icons.Images.Add(m_applicationComm.GetResourceAsImage("debug_package.png"));
                m_icons.Images.Add(m_applicationComm.GetResourceAsImage("debug_alert.png"));
                m_viewSpecTree.ImageList = m_icons;
                m_viewSpecTree.ImageIndex = 16;
                m_viewSpecTree.SelectedImageIndex = 16;
                m_controlTree.ImageList = m_icons;
                m_controlTree.ImageIndex = 16;
                m_controlTree.SelectedImageIndex = 16;
            }
        }

        /// <summary>
        /// Takes the first matching test, so order matters: CheckBox derives from ButtonBase and
        /// gets 16, not 13, and the specific controls come before the generic Control test. A
        /// generic control gets 2 with no children and 4 with any, so an empty Panel gives 2 and a
        /// Panel holding one button gives 4.
        /// </summary>
        private int getImageIndex(Object item)
        {
            if (item is IApplicationComm)
                return 21;
            else if (item is CheckBox)
                return 16;
            else if (item is ButtonBase)
                return 13;
            else if (item is TextBox)
                return 25;
            else if (item is TableLayoutPanel)
                return 14;
            else if (item is Form)
                return 20;
            else if (item is GroupBox)
                return 16;
            else if (item is Label)
                return 8;
            else if (item is Control)
            {
                if (((Control)item).Controls.Count == 0)
                    return 2;
                else
                    return 4;
            }
            else if (item is RootNodeViewSpec)
                return 10;
            else if (item is ControlProxy)
                return 5;
            else if (item is ISpecSystem)
                return 11;
            else if (item is IViewSpec)
                return 13;
            else if (item is IPackageComm)
                return 28;
            else if (item is IDocumentComm)
                return 28;
            else if (item is IContainerComm)
                return 0;
            else if (item is System.ComponentModel.Component)
                return 3;
            else if (item is System.ComponentModel.IContainer)
                return 4;
            else
                return 0;
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Creates the two-by-two split layout and wires both AfterSelect handlers, which the
        /// selection methods later detach and reattach.
        /// </summary>
        private void InitializeComponent()
        {
            m_splitContainer1 = new System.Windows.Forms.SplitContainer();
            m_splitContainer2 = new System.Windows.Forms.SplitContainer();
            m_viewSpecTree = new System.Windows.Forms.TreeView();
            m_controlTree = new System.Windows.Forms.TreeView();
            m_splitContainer3 = new System.Windows.Forms.SplitContainer();
            m_summary = new System.Windows.Forms.TextBox();
            m_controlPropGrid = new System.Windows.Forms.PropertyGrid();
            m_splitContainer1.Panel1.SuspendLayout();
            m_splitContainer1.Panel2.SuspendLayout();
            m_splitContainer1.SuspendLayout();
            m_splitContainer2.Panel1.SuspendLayout();
            m_splitContainer2.Panel2.SuspendLayout();
            m_splitContainer2.SuspendLayout();
            m_splitContainer3.Panel1.SuspendLayout();
            m_splitContainer3.Panel2.SuspendLayout();
            m_splitContainer3.SuspendLayout();
            SuspendLayout();
            // 
            // m_splitContainer1
            // 
            m_splitContainer1.Dock = System.Windows.Forms.DockStyle.Fill;
            m_splitContainer1.Location = new System.Drawing.Point(0, 0);
            m_splitContainer1.Name = "m_splitContainer1";
            m_splitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal;
            // 
            // m_splitContainer1.Panel1
            // 
            m_splitContainer1.Panel1.Controls.Add(m_splitContainer2);
            // 
            // m_splitContainer1.Panel2
            // 
            m_splitContainer1.Panel2.Controls.Add(m_splitContainer3);
            m_splitContainer1.Size = new System.Drawing.Size(486, 377);
            m_splitContainer1.SplitterDistance = 189;
            m_splitContainer1.TabIndex = 0;
            // 
            // m_splitContainer2
            // 
            m_splitContainer2.Dock = System.Windows.Forms.DockStyle.Fill;
            m_splitContainer2.Location = new System.Drawing.Point(0, 0);
            m_splitContainer2.Name = "m_splitContainer2";
            // 
            // m_splitContainer2.Panel1
            // 
            m_splitContainer2.Panel1.Controls.Add(m_viewSpecTree);
            // 
            // m_splitContainer2.Panel2
            // 
            m_splitContainer2.Panel2.Controls.Add(m_controlTree);
            m_splitContainer2.Size = new System.Drawing.Size(486, 189);
            m_splitContainer2.SplitterDistance = 200;
            m_splitContainer2.TabIndex = 0;
            // 
            // m_viewSpecTree
            // 
            m_viewSpecTree.Dock = System.Windows.Forms.DockStyle.Fill;
            m_viewSpecTree.Location = new System.Drawing.Point(0, 0);
            m_viewSpecTree.Name = "m_viewSpecTree";
            m_viewSpecTree.Size = new System.Drawing.Size(200, 189);
            m_viewSpecTree.TabIndex = 0;
            m_viewSpecTree.AfterSelect += m_viewSpecTree_AfterSelect;
            // 
            // m_controlTree
            // 
            m_controlTree.Dock = System.Windows.Forms.DockStyle.Fill;
            m_controlTree.Location = new System.Drawing.Point(0, 0);
            m_controlTree.Margin = new System.Windows.Forms.Padding(0);
            m_controlTree.Name = "m_controlTree";
            m_controlTree.Size = new System.Drawing.Size(282, 189);
            m_controlTree.TabIndex = 0;
            m_controlTree.AfterSelect += m_controlTree_AfterSelect;
            // 
            // m_splitContainer3
            // 
            m_splitContainer3.Dock = System.Windows.Forms.DockStyle.Fill;
            m_splitContainer3.Location = new System.Drawing.Point(0, 0);
            m_splitContainer3.Name = "m_splitContainer3";
            // 
            // m_splitContainer3.Panel1
            // 
            m_splitContainer3.Panel1.Controls.Add(m_summary);
            // 
            // m_splitContainer3.Panel2
            // 
            m_splitContainer3.Panel2.Controls.Add(m_controlPropGrid);
            m_splitContainer3.Size = new System.Drawing.Size(486, 184);
            m_splitContainer3.SplitterDistance = 150;
            m_splitContainer3.TabIndex = 1;
            // 
            // m_summary
            // 
            m_summary.AcceptsReturn = true;
            m_summary.AcceptsTab = true;
            m_summary.BackColor = System.Drawing.SystemColors.Info;
            m_summary.Dock = System.Windows.Forms.DockStyle.Fill;
            m_summary.Location = new System.Drawing.Point(0, 0);
            m_summary.Multiline = true;
            m_summary.Name = "m_summary";
            m_summary.ReadOnly = true;
            m_summary.ScrollBars = System.Windows.Forms.ScrollBars.Both;
            m_summary.Size = new System.Drawing.Size(150, 184);
            m_summary.TabIndex = 0;
            // 
            // m_controlPropGrid
            // 
            m_controlPropGrid.Dock = System.Windows.Forms.DockStyle.Fill;
            m_controlPropGrid.Location = new System.Drawing.Point(0, 0);
            m_controlPropGrid.Name = "m_controlPropGrid";
            m_controlPropGrid.Size = new System.Drawing.Size(332, 184);
            m_controlPropGrid.TabIndex = 0;
            // 
            // ControlAnalyzer
            // 
            AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            Controls.Add(m_splitContainer1);
            Name = "ControlAnalyzer";
            Size = new System.Drawing.Size(486, 377);
            m_splitContainer1.Panel1.ResumeLayout(false);
            m_splitContainer1.Panel2.ResumeLayout(false);
            m_splitContainer1.ResumeLayout(false);
            m_splitContainer2.Panel1.ResumeLayout(false);
            m_splitContainer2.Panel2.ResumeLayout(false);
            m_splitContainer2.ResumeLayout(false);
            m_splitContainer3.Panel1.ResumeLayout(false);
            m_splitContainer3.Panel1.PerformLayout();
            m_splitContainer3.Panel2.ResumeLayout(false);
            m_splitContainer3.ResumeLayout(false);
            ResumeLayout(false);

        }
    }
}
