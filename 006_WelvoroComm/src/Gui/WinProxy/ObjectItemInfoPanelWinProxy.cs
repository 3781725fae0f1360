/*
 * Shows a view spec as a Windows Forms tab page inside the tab control of its parent spec. A
 * single ExtendedTab is both container and control. Hiding removes the page from the tab control,
 * and showing reinserts it at a position taken from the spec's place among its parent's view
 * children. The parent is found directly or, for a linker spec, through the linked spec's parent.
 * The capability flags state which view features the panel supports.
 */
using Welvoro.Comm.Gui.Extensions;
using Welvoro.Comm.Gui.UtilityControls;
using Welvoro.Comm.Base;
using Welvoro.Comm.Gui.Interfaces;
using System.Collections.Generic;
using System.Windows.Forms;

namespace Welvoro.Comm.Gui.WinProxy
{
    public class ObjectItemInfoPanelWinProxy : LayoutWinProxy
    {
        /// <summary>
        /// The page itself; its Parent is non-null only while it sits in a tab control.
        /// </summary>
        private ExtendedTab m_tab;
        public override bool Visible
        {
            get
            {
                // Visibility is read from whether the page is attached, not from base.Visible.
                return m_tab.Parent != null;
            }
            set
            {
                base.Visible = value;
                TabControl c = this.getTabControl();
                // Before the parent's proxy exists there is no tab control, so only base.Visible
                // is updated.
                if (c == null)
                {
                    return;
                }
                // Showing a detached page reinserts it.
                if (m_tab.Parent == null & value)
                {
                    this.reinsertTab();
                    return;
                }
                // Hiding an attached page removes it from the tab control.
                if (m_tab.Parent != null & value == false)
                {
                    c.TabPages.Remove(m_tab);
                    return;
                }
                if (m_tab.Parent != null & value == true)
                {
                    // An attached page that is missing from this tab control's pages is
                    // reinserted.
                    if (!c.TabPages.Contains(m_tab))
                    {
                        this.reinsertTab();
                        return;
                    }
                }
                else if (m_tab.Parent == null & value == false)
                {
                    // A detached page that is still listed is removed from the page collection.
                    if (c.TabPages.Contains(m_tab))
                    {
                        c.TabPages.Remove(m_tab);
                    }
                }
            }
        }

        public override bool HasMouseMoveEvents
        {
            get
            {
                return false;
            }
        }

        public override bool CanHaveLabel
        {
            get
            {
                return false;
            }
        }

        public override bool HasVisible
        {
            get
            {
                return true;
            }
        }

        public override bool HasEnabled
        {
            get
            {
                return true;
            }
        }

        public override bool HasExpanded
        {
            get
            {
                return false;
            }
        }

        public override bool HasChecked
        {
            get
            {
                return false;
            }
        }

        public override bool HasSelected
        {
            get
            {
                return false;
            }
        }

        public override bool HasTextFont
        {
            get
            {
                return true;
            }
        }

        public override bool HasTextColor
        {
            get
            {
                return true;
            }
        }

        public override bool CanSuspendLayoutUpdates
        {
            get
            {
                return false;
            }
        }

        /// <summary>
        /// The tab is assigned as both container and control before the base construction runs.
        /// </summary>
        protected override void constructControls()
        {
            this.m_tab = new ExtendedTab();
            base.m_container = this.m_tab;
            base.m_control = this.m_tab;
            base.constructControls();
        }

        protected override void initializeControls()
        {
            this.m_tab.Dock = DockStyle.Fill;
            // The page caption comes from the spec's label.
            this.m_tab.Text = this.ViewSpec.Label;
            this.m_tab.AutoScroll = false;
        }

        public override void AddedToParent(IControlProxy parent)
        {
            base.AddedToParent(parent);
            // Called after base attachment, so a spec marked invisible has its page removed once
            // the tab control can be found.
            if (!this.ViewSpec.Visible) this.Visible = false;
        }

        public override bool ActivateElement()
        {
            // Only an attached page is selected; activation then continues in the base class.
            if (m_tab.Parent != null)
            {
                TabControl c = this.getTabControl();
                if (c != null)
                {
                    c.SelectedTab = m_tab;
                }
            }
            return base.ActivateElement();
        }

        protected virtual IViewSpec getParentSpec()
        {
            IViewSpec spec = null;
            spec = (IViewSpec)this.ViewSpec.Parent;
            if (spec is ILinkerViewSpec)
            {
                // A linker's own parent is skipped in favour of the parent of the spec it links to
                // in the current context.
                spec = (IViewSpec)((ILinkerViewSpec) spec).GetLinkedViewSpec(this.ViewSpec.CurrentContext).Parent;
            }
            return spec;
        }

        protected virtual TabControl getTabControl()
        {
            TabControl c = null;
            IViewSpec parSpec = this.getParentSpec();
            if (parSpec.ControlProxy != null)
            {
                // The parent's raw container is assumed to be a TabControl; another control type
                // makes this cast throw.
                c = (TabControl) parSpec.ControlProxy.RawContainerControl;
            }
            return c;
        }

        protected void reinsertTab()
        {
            TabControl c = this.getTabControl();
            IViewSpec parSpec = this.getParentSpec();
            int i = 0;
            // i counts view children before this spec. For example, as the third child (i = 2)
            // with four pages present, the page is inserted at 3; with two pages it is appended.
            foreach (IViewSpec spec in parSpec.GetCommChildren<IViewSpec>(false))
            {
                if (this.ViewSpec == spec)
                {
                    if (c.TabPages.Count > i)
                    {
                        c.TabPages.Insert(i + 1, m_tab);
                    }
                    else
                    {
                        c.TabPages.Add(m_tab);
                    }
                    break;
                }
                i++;
            }
        }
    }
}
