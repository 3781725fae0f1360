using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Gui.Extensions;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.Utils;
using Welvoro.Comm.Gui.UtilityControls;
using Welvoro.Comm.Gui.ViewSpecs;

namespace Welvoro.Comm.Gui.WinProxy
{
    /// <summary>
    /// ControlProxy for TabViewSpec elements.
    /// </summary>
    public class TabWinProxy : LayoutWinProxy
    {
        /// <summary>
        /// Tab page used as both container and control; it is detached from its TabControl while
        /// hidden rather than made invisible.
        /// </summary>
        private ExtendedTab m_tab;

        /// <summary>
        /// Visibility means the page is attached to a TabControl, not the base flag.
        /// </summary>
        public override bool Visible
        {
            get
            {
                return m_tab.Parent != null;
            }
            set
            {
                // The base flag is stored first, so it is kept even when no TabControl exists yet
                // and the method returns early.
                base.Visible = value;
                TabControl ctrl = getTabControl();
                if (ctrl == null)
                    return;
                
                // Its not in parent, and we are trying to show item.
                if (m_tab.Parent == null & value)
                    reinsertTab();
                // Its in parent, but we are trying to hide it.
                else if (m_tab.Parent != null & !value)
                    ctrl.TabPages.Remove(m_tab);
                // Its in the parent, and we are trying to show it -- AND its not there?
                else if (m_tab.Parent != null & value)
                {
                    // A page can still have a parent without being in its TabPages, so membership
                    // is checked again before reinserting.
                    if (!ctrl.TabPages.Contains(m_tab))
                        // Its not here.. add it.
                        reinsertTab();
                }
                // Its not in the parent, and we are trying to hide it -- AND its still there?
                else if (m_tab.Parent == null & !value)
                {
                    if (ctrl.TabPages.Contains(m_tab))
                        ctrl.TabPages.Remove(m_tab);
                }
                // The base made the page itself visible (as a Control: TabPage hides Visible); of
                // the pages in the TabControl only the selected one shows, else it covers that one.
                if (ctrl.TabPages.Contains(m_tab))
                    ((Control)m_tab).Visible = ctrl.SelectedTab == m_tab;
            }
        }

        public override bool HasMouseMoveEvents
        {
            get { return false; }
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
            m_tab = new ExtendedTab();
            // Layout stays suspended from construction until DoLayout resumes it with this id.
            m_suspendId = ControlUtilities.MonitoredSuspendLayout(m_tab);
            m_container = m_tab;
            m_control = m_tab;

            base.constructControls();
        }

        protected override void initializeControls()
        {
            m_tab.Dock = DockStyle.Fill;
            m_tab.AutoScroll = false;
        }

        public override void Refresh()
        {
            base.Refresh();
        }

        public override void Add(IControlProxy child)
        {
            base.Add(child);

            // Any auto-scrolling grid child turns scrolling on, and nothing here turns it back
            // off.
            if (child.ViewSpec is GridLayoutViewSpec)
                if (((GridLayoutViewSpec)child.ViewSpec).AutoScroll)
                    m_tab.AutoScroll = true;
        }

        public override void AddedToParent(IControlProxy parent)
        {
            base.AddedToParent(parent);

            // Applied after attaching, so a spec that starts hidden removes its page from the
            // TabControl.
            if (!ViewSpec.Visible)
                Visible = false;
        }


        public override bool ActivateElement()
        {
            // Already added parent?
            if (m_tab.Parent != null)
            {
                TabControl ctrl = getTabControl();
                if (ctrl != null)
                    ctrl.SelectedTab = m_tab;
            }

            return base.ActivateElement();
        }

        /// <summary>
        /// Provide access to the ViewSpec that effects the tabcontrol.  This could be the viewspec at the end
        /// of truncation... or indirectly by the viewspec itself.
        /// </summary>
        protected virtual IViewSpec getParentSpec()
        {
            // When the parent is a linker, the TabControl belongs to the parent of the linked spec
            // in the current context.
            IViewSpec parent = (IViewSpec)ViewSpec.Parent;
            if (parent is ILinkerViewSpec)
                parent = (IViewSpec)((ILinkerViewSpec)parent).GetLinkedViewSpec(ViewSpec.CurrentContext).Parent;

            return parent;
        }

        /// <summary>
        /// Attempt to get the TabControl (is there a control to provide).
        /// </summary>
        protected virtual TabControl getTabControl()
        {
            TabControl ctrl = null;
            IViewSpec infoSpec = getParentSpec();
            // Returns null when the parent spec has no proxy yet. The cast throws if its container
            // is not a TabControl.
            if (infoSpec.ControlProxy != null)
                ctrl = (TabControl)infoSpec.ControlProxy.RawContainerControl;

            return ctrl;
        }

        /// <summary>
        /// Puts the page back at its spec order among the pages currently shown. For example, with
        /// siblings A, B (hidden) and this page, only A is counted, so the page goes in at index 1.
        /// </summary>
        protected void reinsertTab()
        {
            TabControl ctrl = getTabControl();
            int preLayout = ControlUtilities.MonitoredSuspendLayout(ctrl);
            IViewSpec infoSpec = getParentSpec();

            // Detect the appropriate index within the tab control (filter out non TabPages).
            int insert = 0;
            foreach (IViewSpec spec in infoSpec.GetCommChildren<IViewSpec>(false))
            {
                if (ViewSpec == spec)
                {
                    // The clamp keeps the index within the current page count.
                    ctrl.TabPages.Insert(Math.Min(insert, ctrl.TabPages.Count), m_tab);
                    break;
                }
                else
                {
                    TabPage page = spec.ControlProxy?.RawControl as TabPage;
                    if (page != null && page.Parent == ctrl)
                        insert++;
                }
            }

            ControlUtilities.MonitoredResumeLayout(ctrl, preLayout);

            // The label is set only once the page is really in the control.
            if (m_tab != null)
                if (m_tab.Parent != null)
                    if (ctrl.TabPages.Contains(m_tab))
                        m_tab.Text = ViewSpec.Label;
        }

        protected override void updateInspectionColors(List<object> objs)
        {
        }

        public override void DoLayout()
        {
            // Resume layout BEFORE container.
            ControlUtilities.MonitoredResumeLayout(m_tab, m_suspendId);
            base.DoLayout();
        }

        public override void PostLayout()
        {
            // The label is reapplied after layout, only while the page is in the TabControl.
            TabControl ctrl = getTabControl();
            if (ctrl != null)
                if (m_tab != null)
                    if (m_tab.Parent != null)
                        if (ctrl.TabPages.Contains(m_tab))
                            m_tab.Text = ViewSpec.Label;

            base.PostLayout();
            // Forces an immediate repaint of the page after layout.
            m_tab.Update();
        }
    }
}
