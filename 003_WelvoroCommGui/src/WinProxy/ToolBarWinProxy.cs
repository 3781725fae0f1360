/*
 * Maps a toolbar view spec onto a WinForms ToolStrip. Each child whose raw control is a
 * ToolStripItem is appended to the strip and styled by DaylightToolbarRenderer. Reset reapplies
 * the renderer to the whole strip. Both the item styling and the strip styling use large mode only
 * when the spec is a ToolBarViewSpec whose IsSmallSize is false.
 */
using System.Drawing;
using System.Windows.Forms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Gui.Extensions;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.Utils;
using Welvoro.Comm.Gui.UtilityControls;
using Welvoro.Comm.Gui.ViewSpecs;

namespace Welvoro.Comm.Gui.WinProxy
{
    /// <summary>
    /// ControlProxy for handling ToolBarViewSpec objects.
    /// </summary>
    public class ToolBarWinProxy : WinFormsProxy
    {
        private ToolStrip m_group;

        public override bool HasDocking
        {
            get { return true; }
        }
        public override bool HasSize
        {
            get { return true; }
        }
        public override bool HasScroll
        {
            get { return false; }
        }
        public override bool HasLocation
        {
            get { return true; }
        }

        public override bool CanHaveLabel
        {
            get { return false; }
        }

        public override bool HasVisible
        {
            get { return true; }
        }

        public override bool HasEnabled
        {
            get { return true; }
        }
        public override bool HasExpanded
        {
            get { return false; }
        }
        public override bool HasChecked
        {
            get { return false; }
        }
        public override bool HasSelected
        {
            get { return false; }
        }
        public override bool HasTextFont
        {
            get { return true; }
        }
        public override bool HasTextColor
        {
            get { return true; }
        }
        public override bool CanSuspendLayoutUpdates
        {
            get { return false; }
        }


        protected override void constructControls()
        {
            m_group = new ToolStrip();
            // The ToolStrip is both control and container, so base operations on either field
            // target it.
            m_container = m_group;
            m_control = m_group;

            base.constructControls();
        }

        protected override void initializeControls()
        {
            m_group.Text = ViewSpec.Label;
            // Hides the move handle the strip would otherwise draw.
            m_group.GripStyle = ToolStripGripStyle.Hidden;

            base.initializeControls();
        }

        public override void Add(IControlProxy child)
        {
            // The cast relies on constructControls having set m_control to the ToolStrip.
            ToolStrip comp = (ToolStrip)m_control;

            if (child.RawControl is ToolStripItem)
            {
                comp.Items.Add((ToolStripItem)child.RawControl);
                var btn = (ToolStripItem)child.RawControl;
                // Large is true only for a ToolBarViewSpec with IsSmallSize false; any other spec
                // type gets small styling.
                bool large = ViewSpec is ToolBarViewSpec ? ((ToolBarViewSpec)ViewSpec).IsSmallSize == false : false;
                DaylightToolbarRenderer.StyleItem(btn, large);
            }

            // Runs for every child, including those whose raw control is not a ToolStripItem and
            // were therefore not added to Items.
            base.Add(child);
        }

        public override void Reset()
        {
            base.Reset();
            if (m_control is ToolStrip && ViewSpec is ToolBarViewSpec)
            {
                var comp = (ToolStrip)m_control;
                var spec = (ToolBarViewSpec)ViewSpec;

                // The renderer gets the inverse of IsSmallSize as its large flag, matching the
                // per-item styling in Add.
                DaylightToolbarRenderer.Apply(comp, spec.IsSmallSize == false);

                if(spec.IsSmallSize == true)
                {
                    // Only the small setting changes ImageScalingSize; otherwise the strip keeps
                    // whatever size it already had.
                    comp.ImageScalingSize = new Size(16, 16); // so we can replace the icons with 16x16
                }
                
            }
        }
    }
}
