/*
 * Provides a preferences editor: a narrow owner-drawn tree on the left, and on the right a page
 * heading above a scrolling panel that holds the current input page. InitializeTree builds the
 * tree from slash-separated paths, each paired with an ICommBase. Selecting a heading is
 * redirected to the first page beneath it. OnAfterSelect is raised only when the selected page
 * changes. ResetMainPanel docks a given page control and reselects the remembered node. m_lastNode
 * and m_lastTag hold the current page across these calls. Each method that sets the selection
 * itself first detaches the AfterSelect handler, so its own change does not re-enter the handler.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.UtilityControls;
using Welvoro.Comm.Gui.Utils;
using Welvoro.Comm.Gui.ViewSpecs;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace Welvoro.Comm.Gui.UserControls {
    public class PreferencesCtrl : UserControl {
        // +++ Layout metrics - sidebar width, tree row height and indentation.
        // Logical units.
        private const int SidebarWidth = 190;
        private const int RowHeight = 28;
        private const int RowInset = 8;
        private const int TextLeft = 12;
        private const int ChildIndent = 14;
        private const int BarWidth = 3;

        // this top-level heading is moved to the end of the tree
        private const string LastHeading = "Advanced";

        /// <summary>
        /// The list given to InitializeTree. Its first entry supplies the default page when
        /// ResetMainPanel runs before any selection.
        /// </summary>
        private List<CBPair<ICommBase, string>> m_paths;
        /// <summary>
        /// Ends up holding each pair's deepest node, because a pair's entry is rewritten at every
        /// level its path creates.
        /// </summary>
        private Dictionary<CBPair<ICommBase, string>, TreeNode> m_pathsToNode = new Dictionary<CBPair<ICommBase, string>, TreeNode>();

        // nodes with a registered page; the rest are headings
        private HashSet<TreeNode> m_ownsPage = new HashSet<TreeNode>();

        /// <summary>
        /// Stays null until the first selection or the first ResetMainPanel call.
        /// </summary>
        private CBPair<ICommBase, string> m_lastTag;
        private TreeNode m_lastNode;

        private IContainer components;
        private Panel m_sidebar;
        private Panel m_divider;
        private Panel m_content;
        private Label m_parentLabel;
        private Label m_heading;
        private TreeView m_treeView1;
        private Panel m_inputPanel;

        /// <summary>
        /// Raised with the redirected page node. The first selection only records the page and does
        /// not raise it.
        /// </summary>
        public event AfterSelectTreeItem OnAfterSelect;

        public PreferencesCtrl() {
            InitializeComponent();

            m_treeView1.ItemHeight = DpiUnits.Px(this, RowHeight);
            m_treeView1.AfterSelect += new TreeViewEventHandler(m_treeView1_AfterSelect);
            m_treeView1.DrawNode += new DrawTreeNodeEventHandler(drawNode);

            // headings cannot be collapsed, so every branch is always reachable
            m_treeView1.BeforeCollapse += (sender, e) => {
                e.Cancel = true;
            };
        }

        /// <summary>
        /// The handler is detached for the rebuild so that clearing and adding nodes raise no
        /// selections. For example, "General/Fonts" followed by "General" creates General as a
        /// heading tagged with the Fonts pair. The second path then reaches General as its last
        /// segment, retags it and marks it as owning a page.
        /// </summary>
        public void InitializeTree(List<CBPair<ICommBase, string>> paths) {
            m_treeView1.BeginUpdate();
            m_paths = paths;
            m_treeView1.AfterSelect -= new TreeViewEventHandler(m_treeView1_AfterSelect);
            m_treeView1.Nodes.Clear();
            m_pathsToNode.Clear();
            m_ownsPage.Clear();

            foreach (CBPair<ICommBase, string> kvp in paths) {
                // Each segment is both the node key and the input to DisplayName for the visible
                // text.
                string[] paths_ = kvp.Second.Split('/');
                TreeNodeCollection level = m_treeView1.Nodes;

                for (int i = 0; i < paths_.Length; ++i) {
                    string path = paths_[i];

                    TreeNode subNode = null;
                    bool isLeaf = (i == paths_.Length - 1);

                    // A newly made node takes this pair as its tag even at a heading level. It
                    // keeps that tag until a path ending exactly there replaces it.
                    if (!level.ContainsKey(path)) {
                        subNode = level.Add(path, PreferenceDialogViewSpec.DisplayName(path));
                        subNode.Tag = kvp;
                        m_pathsToNode[kvp] = subNode;
                    } else {
                        subNode = level[path];
                        if (isLeaf) {
                            subNode.Tag = kvp;
                            m_pathsToNode[kvp] = subNode;
                        }
                    }

                    // Only the last segment of a path marks its node as owning a page, whether
                    // that node is new or already existed.
                    if (isLeaf) {
                        m_ownsPage.Add(subNode);
                    }
                    level = subNode.Nodes;
                }
            }

            // Indexing by a key that is absent returns null, so a tree without this heading is
            // left unchanged.
            TreeNode last = m_treeView1.Nodes[LastHeading];
            if (last != null) {
                m_treeView1.Nodes.Remove(last);
                m_treeView1.Nodes.Add(last);
            }

            // Collapse is cancelled in the constructor, so the whole tree is expanded once here.
            m_treeView1.ExpandAll();
            m_treeView1.AfterSelect += new TreeViewEventHandler(m_treeView1_AfterSelect);
            m_treeView1.EndUpdate();
        }

        // a heading leads to the first page beneath it, so clicking one opens it
        private TreeNode pageNode(TreeNode node) {
            // Follows first children until it reaches a page node or a node with no children. For
            // example, heading General with children Fonts and Colors yields Fonts. A null node
            // stays null.
            while (node != null && !m_ownsPage.Contains(node) && node.Nodes.Count > 0) {
                node = node.Nodes[0];
            }
            return node;
        }

        private void m_treeView1_AfterSelect(object sender, TreeViewEventArgs e) {
            // Detached so that setting SelectedNode below does not call this handler again.
            m_treeView1.AfterSelect -= m_treeView1_AfterSelect;

            // a heading asks for its first page
            TreeNode target = pageNode(m_treeView1.SelectedNode);
            if (!ReferenceEquals(target, m_treeView1.SelectedNode)) {
                m_treeView1.SelectedNode = target;
            }

            if (target != null && target.Tag != null) {
                if (m_lastNode == null) {
                    m_lastTag = (CBPair<ICommBase, string>)target.Tag;
                    m_lastNode = target;
                } else if (!ReferenceEquals(m_lastNode, target)) {
                    m_lastNode = target;
                    m_lastTag = (CBPair<ICommBase, string>)target.Tag;
                    OnAfterSelect(sender, new TreeViewEventArgs(target, e.Action));
                }
            }

            showHeading(m_lastNode);
            m_treeView1.AfterSelect += new TreeViewEventHandler(m_treeView1_AfterSelect);
        }

        /// <summary>
        /// The page is replaced only when it differs from the one already shown. If nothing has
        /// been selected yet, the first path's node is used, so InitializeTree must have run with
        /// at least one path.
        /// </summary>
        public void ResetMainPanel(Control child) {
            m_treeView1.AfterSelect -= new TreeViewEventHandler(m_treeView1_AfterSelect);
            m_inputPanel.SuspendLayout();

            if (m_inputPanel.Controls.Count == 0 || !ReferenceEquals(m_inputPanel.Controls[0], child)) {
                m_inputPanel.Controls.Clear();
                m_inputPanel.Controls.Add(child);
            }
            child.Visible = true;
            child.BringToFront();
            m_inputPanel.ResumeLayout(true);

            if (m_lastNode == null) {
                m_lastNode = m_pathsToNode[m_paths[0]];
            }
            m_treeView1.SelectedNode = m_lastNode;
            showHeading(m_lastNode);
            m_treeView1.AfterSelect += new TreeViewEventHandler(m_treeView1_AfterSelect);
        }

        /// <summary>
        /// Lays out the page panel, then every container inside the page, parents before children.
        /// </summary>
        public void LayoutPage() {
            if (m_inputPanel.Controls.Count == 0) {
                return;
            }

            m_inputPanel.PerformLayout();
            layoutTree(m_inputPanel.Controls[0]);
        }

        private static void layoutTree(Control control) {
            // Controls without children need no layout pass and end the recursion.
            if (control.Controls.Count == 0) {
                return;
            }

            control.PerformLayout();
            foreach (Control child in control.Controls) {
                layoutTree(child);
            }
        }

        // the page title above the field grids - a child node shows its parent
        // above, so every page says where it sits in the tree
        private void showHeading(TreeNode node) {
            // A null node clears both labels.
            m_heading.Text = node?.Text ?? string.Empty;

            string parent = node?.Parent?.Text ?? string.Empty;
            m_parentLabel.Text = parent;
            // Top-level nodes have no parent, so the docked parent label is hidden and the heading
            // moves up.
            m_parentLabel.Visible = parent.Length > 0;
        }

        // +++ Owner-drawn row - the tree's own node drawing is bypassed
        // entirely: each row paints its background, a hot or selected row a
        // rounded highlight, and the selected row an accent bar. Logical sizes
        // are scaled by the current DPI here.
        private int px(int logical) {
            return DpiUnits.Px(this, logical);
        }

        private void drawNode(object sender, DrawTreeNodeEventArgs e) {
            // Rows that are not visible can arrive with empty bounds and are skipped.
            if (e.Bounds.Height <= 0 || e.Bounds.Width <= 0) {
                return;
            }

            Graphics g = e.Graphics;
            Color surface = m_treeView1.BackColor;

            // full-width fill so nothing of the default node art shows through
            Rectangle row = new Rectangle(0, e.Bounds.Top, m_treeView1.ClientSize.Width, e.Bounds.Height);
            using (SolidBrush fill = new SolidBrush(surface)) {
                g.FillRectangle(fill, row);
            }

            bool selected = ReferenceEquals(e.Node, m_treeView1.SelectedNode);
            bool hot = (e.State & TreeNodeStates.Hot) != 0;

            // Inset by RowInset on each side and by 1 pixel at top and bottom. With a logical row
            // of 28, the highlight is 26 high.
            Rectangle highlight = new Rectangle(row.Left + px(RowInset), row.Top + 1, row.Width - 2 * px(RowInset), row.Height - 2);
            if (selected || hot) {
                // The previous smoothing mode is restored after the rounded fill, so later drawing
                // on this Graphics is unaffected.
                SmoothingMode smoothing = g.SmoothingMode;
                g.SmoothingMode = SmoothingMode.AntiAlias;
                using (GraphicsPath path = DaylightTheme.RoundedRectangle(highlight, px(4))) {
                    using (SolidBrush brush = new SolidBrush(selected ? DaylightTheme.AccentDim : DaylightTheme.Hover)) {
                        g.FillPath(brush, path);
                    }
                }
                g.SmoothingMode = smoothing;

                if (selected) {
                    // The bar is half the highlight height and vertically centred. With a
                    // highlight of 26, the bar is 13 high and starts 6 below the top.
                    int barHeight = highlight.Height / 2;
                    using (SolidBrush bar = new SolidBrush(DaylightTheme.Accent)) {
                        g.FillRectangle(bar, highlight.Left, highlight.Top + (highlight.Height - barHeight) / 2, px(BarWidth), barHeight);
                    }
                }
            }

            Font face = selected ? DaylightTheme.Strong : DaylightTheme.Body;
            // Text starts after the inset, the text margin and one indent per level. For a child
            // at logical scale this gives 8 + 12 + 14 = 34.
            int rowIndent = highlight.Left + px(TextLeft) + e.Node.Level * px(ChildIndent);
            Rectangle textBounds = new Rectangle(rowIndent, row.Top, highlight.Right - rowIndent - px(4), row.Height);
            // The text background matches the fill beneath it, so the text's cell blends into the
            // highlight.
            Color textBack = selected ? DaylightTheme.AccentDim : (hot ? DaylightTheme.Hover : surface);
            TextRenderer.DrawText(g, e.Node.Text, face, textBounds, selected ? DaylightTheme.Ink : DaylightTheme.InkSecondary, textBack, TextFormatFlags.EndEllipsis | TextFormatFlags.NoPrefix | TextFormatFlags.SingleLine | TextFormatFlags.VerticalCenter | TextFormatFlags.NoPadding);
        }

        protected override void Dispose(bool disposing) {
            if (disposing && components != null) {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent() {
            m_sidebar = new Panel();
            m_treeView1 = new TreeView();
            m_divider = new Panel();
            m_content = new Panel();
            m_parentLabel = new PageTitle();
            m_heading = new PageTitle();
            m_inputPanel = new PagePanel();
            m_sidebar.SuspendLayout();
            m_content.SuspendLayout();
            SuspendLayout();
            //
            // m_sidebar
            //
            m_sidebar.BackColor = DaylightTheme.Ground;
            m_sidebar.Controls.Add(m_treeView1);
            m_sidebar.Dock = DockStyle.Left;
            m_sidebar.Name = "m_sidebar";
            m_sidebar.Padding = new Padding(0, 10, 0, 10);
            m_sidebar.Size = new Size(SidebarWidth, 300);
            m_sidebar.TabIndex = 0;
            //
            // m_treeView1
            //
            m_treeView1.BackColor = DaylightTheme.Ground;
            m_treeView1.BorderStyle = BorderStyle.None;
            m_treeView1.Dock = DockStyle.Fill;
            m_treeView1.DrawMode = TreeViewDrawMode.OwnerDrawAll;
            m_treeView1.FullRowSelect = true;
            m_treeView1.HideSelection = false;
            m_treeView1.HotTracking = true;
            m_treeView1.Name = "m_treeView1";
            m_treeView1.ShowLines = false;
            m_treeView1.ShowPlusMinus = false;
            m_treeView1.ShowRootLines = false;
            m_treeView1.TabIndex = 0;
            //
            // m_divider
            //
            m_divider.BackColor = DaylightTheme.Hairline;
            m_divider.Dock = DockStyle.Left;
            m_divider.Name = "m_divider";
            m_divider.Size = new Size(1, 300);
            m_divider.TabStop = false;
            //
            // m_content
            //
            m_content.BackColor = DaylightTheme.Surface;
            m_content.Controls.Add(m_inputPanel);
            m_content.Controls.Add(m_heading);
            m_content.Controls.Add(m_parentLabel);
            m_content.Dock = DockStyle.Fill;
            m_content.Name = "m_content";
            m_content.Padding = new Padding(0, ChildIndent, 0, 0);
            m_content.TabIndex = 1;
            //
            // m_parentLabel
            //
            m_parentLabel.AutoSize = false;
            m_parentLabel.Dock = DockStyle.Top;
            m_parentLabel.Font = DaylightTheme.Body;
            m_parentLabel.ForeColor = DaylightTheme.InkSecondary;
            m_parentLabel.Name = "m_parentLabel";
            m_parentLabel.Size = new Size(200, 16);
            m_parentLabel.UseMnemonic = false;
            //
            // m_heading
            //
            m_heading.AutoSize = false;
            m_heading.Dock = DockStyle.Top;
            m_heading.Font = DaylightTheme.Title;
            m_heading.ForeColor = DaylightTheme.Ink;
            m_heading.Name = "m_heading";
            m_heading.Size = new Size(200, 30);
            m_heading.UseMnemonic = false;
            //
            // m_inputPanel
            //
            m_inputPanel.Dock = DockStyle.Fill;
            m_inputPanel.Name = "m_inputPanel";
            m_inputPanel.TabIndex = 0;
            //
            // PreferencesCtrl
            //
            AutoScaleDimensions = new SizeF(6F, 13F);
            AutoScaleMode = AutoScaleMode.Font;
            Controls.Add(m_content);
            Controls.Add(m_divider);
            Controls.Add(m_sidebar);
            MinimumSize = new Size(450, 300);
            Name = "PreferencesCtrl";
            Size = new Size(640, 360);
            m_sidebar.ResumeLayout(false);
            m_content.ResumeLayout(false);
            ResumeLayout(false);
        }

        // page titles - the node name above the page and the parent above that
        private sealed class PageTitle : Label {
            protected override void OnPaint(PaintEventArgs e) {
                int inset = DpiUnits.Px(this, 16);
                // Drawn with a 16-unit margin on each side. The width is clamped at zero when the
                // label is narrower than both margins.
                Rectangle bounds = new Rectangle(inset, 0, Math.Max(0, Width - 2 * inset), Height);
                TextRenderer.DrawText(e.Graphics, Text, Font, bounds, ForeColor, TextFormatFlags.EndEllipsis | TextFormatFlags.NoPrefix | TextFormatFlags.SingleLine | TextFormatFlags.NoPadding);
            }
        }

        // the host every input page is docked in - it scrolls and fits the
        // page's label column before each layout
        private sealed class PagePanel : Panel, IEditorPage {
            public PagePanel() {
                AutoScroll = true;
            }

            protected override void OnLayout(LayoutEventArgs levent) {
                // The label column is fitted before the base layout, so the docked page is
                // arranged with the updated widths.
                EditorLayout.FitLabelColumn(this);
                base.OnLayout(levent);
            }
        }
    }
}
