/*
 * Lays out child proxies in an EditorFlowPanel, a FlowLayoutPanel that serves as both the control
 * and the container. Construction suspends the panel's layout; DoLayout enables AutoSize, resumes
 * layout, and then runs the base layout. When EditorLayout applies to the view spec, the panel
 * drops its margin and padding, wraps at its own measured width and relays out when its width
 * changes. In that mode each added child gets margins converted through DpiUnits.Px, and buttons
 * are also passed to EditorLayout.PushButton. GetChildrenArea estimates the space the children
 * need if they are laid side by side.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Welvoro.Comm.Gui.Utils;
using Welvoro.Comm.Gui.Interfaces;

namespace Welvoro.Comm.Gui.WinProxy
{

    public class FlowLayoutWinProxy : LayoutWinProxy
    {
        public override bool CanHaveLabel { get { return false; } }
        public override bool HasVisible { get { return true; } }
        public override bool HasEnabled { get { return true; } }
        public override bool HasExpanded { get { return false; } }
        public override bool HasChecked { get { return false; } }
        public override bool HasSelected { get { return false; } }
        public override bool HasTextFont { get { return true; } }
        public override bool HasTextColor { get { return true; } }


        protected override void constructControls()
        {
            FlowLayoutPanel ctrl = new EditorFlowPanel();
            m_suspendId = ControlUtilities.MonitoredSuspendLayout(ctrl);
            m_control = m_container = ctrl;
            base.constructControls();
        }
        protected override void initializeControls()
        {
            // GrowAndShrink lets the auto-sized panel shrink as well as grow to fit its children.
            // The name prefix makes the panel identifiable from its spec's name.
            FlowLayoutPanel ctrl = (FlowLayoutPanel)m_container;
            ctrl.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            ctrl.Name = "FlowLayout: " + this.ViewSpec.Name;
            if (EditorLayout.Applies(ViewSpec))
            {
                ctrl.Margin = Padding.Empty;
                ctrl.Padding = Padding.Empty;
                ((EditorFlowPanel)ctrl).WrapAtOwnWidth = true;
                EditorLayout.RelayoutOnWidthChange(ctrl);
            }
        }
        /// <summary>
        /// base.Add runs first. The margins are applied only in EditorLayout mode: 4 units at top
        /// and bottom, 6 on the right and none on the left, each converted by DpiUnits.Px for that
        /// child.
        /// </summary>
        public override void Add(IControlProxy child)
        {
            base.Add(child);
            if (EditorLayout.Applies(ViewSpec))
            {
                // Children whose addable object is not a Control are added but get no margin
                // adjustment.
                Control c = child.GetAddableObject() as Control;
                if (c != null)
                {
                    Button b = c as Button;
                    if (b != null)
                    {
                        EditorLayout.PushButton(b);
                    }
                    int pad = DpiUnits.Px(c, 4);
                    c.Margin = new Padding(0, pad, DpiUnits.Px(c, 6), pad);
                }
            }
        }

        public override System.Drawing.Rectangle GetChildrenArea()
        {
            // We want to identify a rectangle that is the height of the max height and width of the sum of the widths of all of the
            // children - so, about all we need to do is fetch and combine the children's areas
            List<string> strs = new List<string>();
			System.Drawing.Rectangle retval = new System.Drawing.Rectangle(0,0,0,0);
            if (GetSizableObject() is Control)
            {
                foreach (IControlProxy child in this.Children)
                {
                    if (child == null)
                    {
                        continue;
                    }
                    string s = child.Name;
                    // A child is skipped when either spec dimension is exactly 0 or when its own
                    // measured area is empty. Positive spec dimensions override the measured ones,
                    // while negative values keep the measurements. For example, children measuring
                    // 100x20 and 50x30 combine to 150x30.
                    if (child.ViewSpec.Height != 0 && child.ViewSpec.Width != 0)
                    {
                        System.Drawing.Rectangle r = child.GetChildrenArea();
                        s = String.Format("{0} {1}", s, r);
                        if (r.Width > 0 && r.Height > 0)
                        {
                            if (child.ViewSpec.Height > 0)
                            {
                                r.Height = child.ViewSpec.Height;
                            }
                            if (child.ViewSpec.Width > 0)
                            {
                                r.Width = child.ViewSpec.Width;
                            }
                            // Rectangle.IsEmpty is true only while X, Y, Width and Height are all
                            // zero, so the first qualifying child's rectangle, including its
                            // location, seeds the result. Later children only add width and raise
                            // the height.
                            if (retval.IsEmpty)
                            {
                                retval = r;
                            }
                            else
                            {
                                retval.Width = retval.Width + r.Width;
                                if (r.Height > retval.Height)
                                {
                                    retval.Height = r.Height;
                                }
                            }
                        }
                    }
                    strs.Add(s);
                }
            }
            return retval;
        }

        public override void DoLayout()
        {
            // Unlike the other proxies, this one resumes its own panel before calling
            // base.DoLayout.
            if (m_container is FlowLayoutPanel)
            {
                ((FlowLayoutPanel)m_container).AutoSize = true;
                ControlUtilities.MonitoredResumeLayout(
                    ((FlowLayoutPanel)m_container), m_suspendId);
            }
            base.DoLayout();
        }


        /// <summary>
        /// When both WrapAtOwnWidth and WrapContents are set, the proposed width is replaced by
        /// EditorLayout.MeasureWidth before the base computes the preferred size. Wrapping is then
        /// measured against that width rather than the width offered by the parent.
        /// </summary>
        class EditorFlowPanel : FlowLayoutPanel
        {
            public bool WrapAtOwnWidth
            {
                get;
                set;
            }
            public override System.Drawing.Size GetPreferredSize(System.Drawing.Size proposedSize)
            {
                if (WrapAtOwnWidth && WrapContents)
                {
                    proposedSize.Width = EditorLayout.MeasureWidth(this, proposedSize);
                }
                return base.GetPreferredSize(proposedSize);
            }
        }
    }
}
