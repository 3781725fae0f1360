/*
 * Draws an expression tree as a wrapping row of links and bracket labels, one link per node, and
 * reports which node a click picked. Rebuild disposes the old controls and recurses through
 * addLinks, which records each link against its node in two dictionaries. A click marks that link
 * as current and raises OnLinkClicked with the node, or, for an empty child slot, with the parent
 * and "Left" or "Right".
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Drawing;
using Welvoro.Comm.Expressions;

namespace Welvoro.Comm.Gui.UserControls
{
    /// <summary>
    /// ChildPos is "Left" or "Right" only when the click hit an empty child slot; otherwise it is
    /// empty.
    /// </summary>
    public class ExpressionPanelEventArgs : EventArgs
    {
        protected IExpressionBase m_expressionComm;
        public IExpressionBase Expression { get { return m_expressionComm; } }
       
        protected string m_childPos;
        public string ChildPos { get { return m_childPos; } }

        public ExpressionPanelEventArgs(IExpressionBase exp, string childPos)
        {
            m_expressionComm = exp;
            m_childPos = childPos;
        }
    }

    public partial class ExpressionPanel : FlowLayoutPanel
    {
        /// <summary>
        /// Only links for non-null nodes are kept here; a link for a null child is resolved through
        /// its Tag instead.
        /// </summary>
        private Dictionary<LinkLabel, IExpressionBase> m_linkMap;
        private Dictionary<IExpressionBase, LinkLabel> m_linkMapRev;

        /// <summary>
        /// Links are numbered as created, so a node's link comes before its children's: for a+b the
        /// "+" gets 0, a gets 1 and b gets 2, while the panel shows "( a + b )".
        /// </summary>
        private int m_curTabStop;
        public LinkLabel m_curLink;

        public event OnLinkClickedHandler OnLinkClicked;

        public ExpressionPanel()
        {
            InitializeComponent();
            FlowDirection = FlowDirection.LeftToRight;
            WrapContents = true;

            m_linkMap = new Dictionary<LinkLabel, IExpressionBase>();
            m_linkMapRev = new Dictionary<IExpressionBase, LinkLabel>();
            m_curLink = null;
            m_curTabStop = 0;
        }

        public void Rebuild(IExpressionBase rootNode)
        {
            // Runs backwards because disposing a control removes it from Controls; each child got
            // its own Font in addLinks, so that Font is disposed too unless it is the panel's own.
            for (int i = Controls.Count - 1; i >= 0; i--)
            {
                Control c = Controls[i];
                Font cf = c.Font;
                c.Dispose();
                if (cf != Font)
                    cf.Dispose();
            }
            m_curLink = null;
            m_linkMap.Clear();
            m_linkMapRev.Clear();
            m_curTabStop = 0;
            SuspendLayout();
            addLinks(rootNode);
            ResumeLayout(true);
        }

        public void SelectExpression(IExpressionBase node)
        {
            if (node != null && m_linkMapRev.ContainsKey(node))
                m_linkMapRev[node].Select();
        }

        /// <summary>
        /// Returns the node's link so the caller can tag it with the parent and side. A null node
        /// is not mapped and falls into the bracket branch, showing "( ??? )".
        /// </summary>
        private LinkLabel addLinks(IExpressionBase exprNode)
        {
            LinkLabel lnk = new LinkLabel();
            Font f = lnk.Font;
            lnk.Font = new Font(f.Name, f.Size + 2, FontStyle.Bold | FontStyle.Underline, f.Unit);
            if (exprNode != null)
            {
                m_linkMap[lnk] = exprNode;
                m_linkMapRev[exprNode] = lnk;
            }
            lnk.VisitedLinkColor = System.Drawing.Color.Red;
            lnk.LinkColor = Color.Blue;
            lnk.DisabledLinkColor = System.Drawing.Color.Yellow;
            lnk.LinkBehavior = LinkBehavior.HoverUnderline;
            lnk.TabIndex = m_curTabStop++;
            lnk.TabStop = true;
            lnk.AutoSize = true;
            lnk.LinkClicked += new LinkLabelLinkClickedEventHandler(linkLabel_LinkClicked);
            if (exprNode is IExpressionValue)
            {
                IExpressionValue v = (IExpressionValue)exprNode;
                lnk.Text = v.Text;
                Controls.Add(lnk);
            }
            else
            {
                Label l = new Label();
                l.Text = "(";
                l.Font = new Font(f.Name, f.Size + 2, FontStyle.Bold, f.Unit);
                l.AutoSize = true;
                Controls.Add(l);
                if(exprNode is IExpressionOp)
                {
                    IExpressionOp op = (IExpressionOp)exprNode;
                    // The order of Controls.Add gives infix order: bracket, left subtree,
                    // operator, right subtree, bracket; a group shows its operator before its one
                    // operand.
                    LinkLabel left = addLinks(op.Left);
                    left.Tag = new object[] { op, "Left" };
                    lnk.Text = parseForLink(op.OperatorText);
                    Controls.Add(lnk);
                    LinkLabel right = addLinks(op.Right);
                    right.Tag = new object[] { op, "Right" };
                }
                else if (exprNode is IExpressionGroup)
                {
                    IExpressionGroup gr = (IExpressionGroup)exprNode;
                    lnk.Text = parseForLink(gr.OperatorText);
                    Controls.Add(lnk);
                    LinkLabel left = addLinks(gr.Left);
                    left.Tag = new object[] { gr, "Left" };
                }
                else
                {
                    lnk.Text = "???";
                    Controls.Add(lnk);
                }
                Label r = new Label();
                r.Text = ")";
                r.Font = new Font(f.Name, f.Size + 2, FontStyle.Bold, f.Unit);
                r.AutoSize = true;
                Controls.Add(r);
            }

            return lnk;
        }

        private string parseForLink(string input)
        {
            // A single & in label text marks a mnemonic, so doubling shows it literally: "&&"
            // becomes "&&&&" and displays as "&&".
            return input.Replace("&", "&&");
        }

        private void linkLabel_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            if (sender is LinkLabel)
            {
                IExpressionBase nextNode = null;
                string childPos = string.Empty;
                LinkLabel lnk = (LinkLabel)sender;
                // Only the current link stays marked visited, in red.
                if (m_curLink != null)
                    m_curLink.Links[0].Visited = false;
                m_curLink = lnk;
                m_curLink.Links[0].Visited = true;
                // The map wins over the Tag, so a mapped child reports itself rather than its
                // parent; an unmapped link with no Tag (a null root) reports a null node.
                if (m_linkMap.ContainsKey(lnk))
                    nextNode = m_linkMap[lnk];
                else if (lnk.Tag != null)
                {
                    object[] tag = (object[])lnk.Tag;
                    nextNode = (IExpressionBase)tag[0];
                    childPos = (string)tag[1];
                }
                ExpressionPanelEventArgs args = new ExpressionPanelEventArgs(nextNode, childPos);
                if (OnLinkClicked != null)
                    OnLinkClicked(sender, args);
            }
        }
    }
}
