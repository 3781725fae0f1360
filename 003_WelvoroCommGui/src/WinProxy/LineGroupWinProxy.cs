using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.Utils;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Containers;

namespace Welvoro.Comm.Gui.WinProxy
{
    /// <summary>
    /// Group of child controls laid out in rows, hosted in a panel and, when the spec asks for a
    /// border, wrapped in a group box.
    /// </summary>
    public class LineGroupWinProxy : VerticalLayoutWinProxy
    {

        /// <summary>
        ///     Handles container controls.
        /// </summary>
        protected Panel m_layout;

        /// <summary>
        ///     The group node sometimes has a box around it (grouping).
        /// </summary>
        protected LineGroupExtendedGroupBox m_groupbox;

        /// <summary>
        /// These three lists run in parallel: entry i of each belongs to the same child, filled in
        /// AddControl and cleared in initializeControls.
        /// </summary>
        private List<IControlProxy> m_inputs_line;
        private List<Control> m_labels_line;
        private List<Control> m_controls_line;

        /// <summary>
        ///     Indicates whether this object can have a label.
        /// </summary>
        public override bool CanHaveLabel
        {
            get
            {
                return false;
            }
        }

        /// <summary>
        ///     Indicates whether this object can have value of type visible.
        /// </summary>
        public override bool HasVisible { get { return true; } }

        /// <summary>
        ///     Indicates whether this object can have value of type padding.
        /// </summary>
        public override bool HasPadding { get { return true; } }

        /// <summary>
        ///     Indicates whether this object can have value of type margins.
        /// </summary>
        public override bool HasMargins { get { return true; } }

        /// <summary>
        ///     Indicates whether this object can have value of type scroll.
        /// </summary>
        public override bool HasScroll { get { return true; } }

        /// <summary>
        ///     Indicates whether this object can have value of type docking.
        /// </summary>
        public override bool HasDocking { get { return true; } }

        /// <summary>
        ///     Indicates whether this object can have value of type enabled.
        /// </summary>
        public override bool HasEnabled { get { return true; } }

        /// <summary>
        ///     Indicates whether this object can have value of type expanded.
        /// </summary>
        public override bool HasExpanded { get { return false; } }

        /// <summary>
        ///     Indicates whether this object can have value of type checked.
        /// </summary>
        public override bool HasChecked { get { return false; } }

        /// <summary>
        ///     Indicates whether this object can have value of type selected.
        /// </summary>
        public override bool HasSelected { get { return false; } }

        /// <summary>
        ///     Indicates whether this object can have value of type text font.
        /// </summary>
        public override bool HasTextFont { get { return true; } }

        /// <summary>
        ///     Indicates whether this object can have value of type text color.
        /// </summary>
        public override bool HasTextColor { get { return true; } }

        /// <summary>
        ///     Here you should set any controls that are visible along with any child container controls.
        /// </summary>
        public LineGroupWinProxy()
        {
            m_inputs_line = new List<IControlProxy>();
            m_labels_line = new List<Control>();
            m_controls_line = new List<Control>();
        }

        #region Windows Specific Code
        protected override void constructControls()
        {
            base.constructControls();
            // m_container is set up by the base class; it is read here, then placed inside
            // m_layout and assigned back at the end of this method.
            TableLayoutPanel container = (TableLayoutPanel)(m_container);
            LineGroupViewSpec spec = (LineGroupViewSpec)ViewSpec;

            // New children add rows, not columns, so each line stacks vertically.
            container.GrowStyle = TableLayoutPanelGrowStyle.AddRows;

            m_layout = new LineGroupPanel();
            m_layout.Name = "m_layout";
            // The returned id is needed to resume m_layout in DoLayout; layout stays suspended
            // until then.
            m_suspendId = m_layout.MonitoredSuspendLayout();

            m_layout.Controls.Add((Control)m_container);

            // With a border the outer control is the group box (box > panel > table); without one
            // it is the panel itself.
            if (spec.ShowBorder)
            {
                m_groupbox = new LineGroupExtendedGroupBox();
                m_groupbox.Name = "m_groupbox";
                m_groupbox.MonitoredSuspendLayout();
                m_control = m_groupbox;
                m_groupbox.Controls.Add(m_layout);
            }
            else
            {
                m_control = m_layout;
            }
            m_container = container;
        }

        protected override void initializeControls()
        {
            base.initializeControls();

            // 15 pixels are reserved at the right for a scroll bar when the spec scrolls; e.g.
            // bordered group box right padding becomes 5 + 15 = 20.
            int scrollBarWidth = ViewSpec.ScrollType != ScrollTypes.None ? 15 : 0;

            LineGroupViewSpec spec = (LineGroupViewSpec)ViewSpec;
            TableLayoutPanel table = (TableLayoutPanel)m_container;

            // Cleared so a re-initialization does not keep children from the previous build.
            m_inputs_line.Clear();
            m_labels_line.Clear();
            m_controls_line.Clear();

            #region Set Layout and Padding for AutoScrolling Containers
            if (ViewSpec.ScrollType != ScrollTypes.None)
            {
                if (spec.ShowBorder)
                {
                    m_groupbox.AutoSizeMode = AutoSizeMode.GrowAndShrink;
                    m_layout.AutoSizeMode = AutoSizeMode.GrowAndShrink;
                    // The inner panel scrolls when this spec asks for auto scroll or its parent
                    // scrolls; the table itself never scrolls, so only one scroll bar appears.
                    m_layout.AutoScroll = ViewSpec.AutoScroll || ((IViewSpec)(ViewSpec.Parent)).ScrollType != ScrollTypes.None;
                    table.AutoScroll = false;

                    m_groupbox.Text = ViewSpec.Label;
                    m_groupbox.FlatStyle = FlatStyle.Flat;
                    m_groupbox.Padding = new Padding(10, 5, 5 + scrollBarWidth, 5);
                    m_groupbox.Margin = new Padding(2, 1, 5 + scrollBarWidth, 1);

                    m_layout.Margin = new Padding(1, 1, 5 + scrollBarWidth, 5);
                    m_layout.Padding = new Padding(3, 2, 2, 2);

                    table.Padding = new Padding(1, 1, 5 + scrollBarWidth, 1);
                    table.Margin = new Padding(1, 1, 5 + scrollBarWidth, 1);

                    table.AutoSizeMode = AutoSizeMode.GrowAndShrink;
                }
                else
                {
                    m_layout.Margin = new Padding(1, 1, 7 + scrollBarWidth, 1);
                    m_layout.Padding = new Padding(5, 2, 5 + scrollBarWidth, 5);
                    m_layout.AutoSizeMode = AutoSizeMode.GrowAndShrink;

                    table.AutoSizeMode = AutoSizeMode.GrowAndShrink;
                    table.Padding = new Padding(5, 2, 5 + scrollBarWidth, 2);
                    table.Margin = new Padding(5, 2, 5 + scrollBarWidth, 2);
                    table.AutoScroll = false;
                }
            }
            #endregion
            #region Set Layout and Padding for Unscrolled Containers
            else
            {
                if (spec.ShowBorder)
                {
                    m_groupbox.AutoSizeMode = AutoSizeMode.GrowAndShrink;
                    m_groupbox.Padding = new Padding(3, 3, 3, 3);
                    m_groupbox.Margin = new Padding(1, 3, 3, 1);

                    m_layout.Margin = new Padding(1, 1, 5, 1);
                    m_layout.Padding = new Padding(3, 2, 5, 5);

                    m_groupbox.Text = ViewSpec.Label;
                    m_groupbox.FlatStyle = FlatStyle.Flat;
                    // Without scrolling nothing in the group scrolls.
                    table.AutoScroll = false;
                    table.AutoSizeMode = AutoSizeMode.GrowAndShrink;
                    m_layout.AutoScroll = false;
                }
                else
                {
                    m_layout.Margin = new Padding(1, 1, 1 + scrollBarWidth, 1);
                    m_layout.Padding = new Padding(1, 1, 1, 1);
                    m_layout.AutoSizeMode = AutoSizeMode.GrowAndShrink;

                    table.AutoSizeMode = AutoSizeMode.GrowAndShrink;

                    table.Padding = new Padding(1, 1, 1, 1);
                    table.Margin = new Padding(1, 1, 1, 1);
                    table.AutoScroll = false;
                }
            }
            #endregion

            if (spec.ShowBorder)
            {
                m_groupbox.Dock = DockStyle.Fill;
                // Docked to the top rather than filling: Mono sizes an auto-sized group box by its
                // filling child's current bounds, so the box could grow but never shrink back.
                m_layout.Dock = DockStyle.Top;
            }
            else
            {
                m_layout.Dock = DockStyle.Fill;
            }
            table.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            table.Dock = DockStyle.Fill;
            if (spec.ShowBorder)
            {
                m_groupbox.AutoSize = true;
            }
            m_layout.AutoSize = true;

            table.AutoSize = true;
            
            // The editor layout replaces the margins and padding set above, so it must run after
            // them.
            if ( Utils.EditorLayout.Applies( ViewSpec ) )
            {
                editorSection( spec, table );
            }
        }


        private void editorSection(LineGroupViewSpec spec, TableLayoutPanel table)
        {
            Control control = (Control) m_control;
            // 12 logical units scaled to the device DPI; half of it (6 at 96 DPI) spaces groups
            // vertically.
            int labelSpacing = DpiUnits.Px(control, 12);

            table.Margin = Padding.Empty;
            table.Padding = Padding.Empty;
            table.AutoScroll = false;

            // Suppress padding and margins on the internal panel.
            m_layout.Padding = Padding.Empty;
            m_layout.Margin = Padding.Empty;
            // In editor layout scrolling depends only on this spec's own ScrollType.
            m_layout.AutoScroll = spec.ScrollType != ScrollTypes.None;

            if (spec.ShowBorder)
            {
                m_groupbox.Margin = new Padding( 0, labelSpacing / 2, 0, labelSpacing / 2);
                m_groupbox.Padding = new Padding( 0, DpiUnits.Px(control, 6 ), 0, DpiUnits.Px(control, 4));
            }
            else
            {
                m_layout.Margin = new Padding( 0, 0, 0, labelSpacing / 2);
            }

            // Only the root group gets extra padding, added on top of what it already has.
            if ( Utils.EditorLayout.IsRoot( spec ) )
            {
                // Add more room for the border/filigree.
                control.Padding += rootPadding( control );
            }
        }

        /// <summary>
        ///     Reset any properties that monitor values. This is the chance to update controls with changes made by the Model
        ///     classes.
        /// </summary>
        public override void Reset()
        {
            base.Reset();
            LineGroupViewSpec spec = ((LineGroupViewSpec)(ViewSpec));
            TableLayoutPanel container = (TableLayoutPanel)m_container;
            // The border caption is updated only when the label changed, to avoid needless
            // repaints.
            if (spec.ShowBorder && ((m_groupbox != null) && (m_groupbox.Text != spec.Label)))
            {
                m_groupbox.Text = spec.Label;
            }
        }

        public override void AddControl(IControlProxy child, Control label, Control control)
        {
            // A button with a spec width is held to at most that width; 0 in MaximumSize height
            // means no height limit.
            if (control is ButtonBase && child.ViewSpec.Width > 0)
            {
                ((ButtonBase)control).AutoSize = false;
                ((ButtonBase)control).MaximumSize = new Size( child.ViewSpec.Width, 0 );
            }
            m_inputs_line.Add(child);
            m_labels_line.Add(label);
            m_controls_line.Add(control);
            base.AddControl(child, label, control);
        }

        public override bool GetCanAddLabelObject()
        {
            return true;
        }

        /// <summary>
        /// Returns the Control/object that implements the IScrollable interface. Derived classes can override this behavior.
        /// </summary>
        /// <returns></returns>
        public override object GetScrollableObject()
        {
            // Scrolling is on the inner panel, not the table or group box.
            return m_layout;
        }

        public override void DoLayout()
        {
            LineGroupViewSpec lg_spec = (LineGroupViewSpec)ViewSpec;
            TableLayoutPanel table = (TableLayoutPanel)m_container;

            
            // Children are laid out by the base first, then the suspended layouts resume from
            // inside out: table, panel, then group box.
            base.DoLayout();

            table.MonitoredResumeLayout();
            // Resumes with the id saved in constructControls, pairing the suspend from there.
            m_layout.MonitoredResumeLayout( m_suspendId );
            
            if (m_groupbox != null)
            {
                m_groupbox.PerformLayout();
                m_groupbox.MonitoredResumeLayout();
            }

        }

        #endregion
    }
}
