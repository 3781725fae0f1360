/*
 * Presents a status bar as a WinForms StatusStrip that shows item tooltips and serves as both
 * control and container. Add appends ToolStripItem children to the strip's Items before the base
 * Add runs. The strip's layout stays suspended from construction until DoLayout refreshes it and
 * resumes layout.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.UtilityControls;
using Welvoro.Comm.Gui.Utils;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Utils;
using System;
using System.Windows.Forms;

namespace Welvoro.Comm.Gui.WinProxy
{
    // This element can participate in queue driven structure. 
    public class StatusStripWinProxy : Welvoro.Comm.Gui.Extensions.WinFormsProxy
    {
        #region Constructors/Initializers
        /// <summary>
        /// Created in constructControls and shared as both m_control and m_container.
        /// </summary>
        private StatusStrip m_status;

        public override Boolean CanHaveLabel
        {
            get { return true; }
        }

        public override Boolean HasDocking
        {
            get { return false; }
        }

        public override Boolean HasVisible
        {
            get { return true; }
        }

        public override Boolean HasEnabled
        {
            get { return true; }
        }

        public override Boolean HasExpanded
        {
            get { return true; }
        }

        public override Boolean HasChecked
        {
            get { return true; }
        }

        public override Boolean HasSelected
        {
            get { return true; }
        }

        public override Boolean HasTextFont
        {
            get { return true; }
        }

        public override Boolean HasTextColor
        {
            get { return true; }
        }

        protected override void constructControls()
        {
            base.constructControls();

            m_status = new StatusStrip();
            m_status.ShowItemToolTips = true;
            DaylightToolTip.Attach(m_status);

            // The token kept here is used by DoLayout to resume layout.
            m_suspendId = ControlUtilities.MonitoredSuspendLayout(m_status);
            m_control = m_container = m_status;
        }

        protected override void initializeControls()
        {
            base.initializeControls();
        }

        public override void Add(IControlProxy child)
        {
            // this function actually only binds data received from spec to the data input of the actual element.
            if (m_container != null && child.RawControl != null)
            {
                // Only ToolStripItem children join the strip's Items; base.Add still runs for
                // every child, including ones with a null RawControl.
                if (child.RawControl is ToolStripItem)
                {
                    ToolStripItem child_ctr = (ToolStripItem)child.RawControl;
                    StatusStrip tspParent = (StatusStrip)m_container;
                    if (tspParent != null)
                    {
                        tspParent.Items.Add(child_ctr);
                    }
                }
            }
            base.Add(child);
        }

        public override void DoLayout()
        {
            base.DoLayout();
            // Refreshes the strip after the base layout, then resumes the layout suspended in
            // constructControls.
            m_status.Refresh();
            ControlUtilities.MonitoredResumeLayout(m_status, m_suspendId);
        }

        /// <summary>
        /// Overridden empty, so no scroll-area sizing runs for the strip.
        /// </summary>
        protected override void updateScrollAreaSize()
        {
        }
        #endregion
    }
} 
