/*
 * Hosts child proxies in one auto-sizing panel that fills its parent. Activating the element
 * brings the child chosen by the spec's SelectedIndex to the front. Layout of the panel is
 * suspended in constructControls and resumed in DoLayout.
 */
using System.Drawing.Design;
using System.Windows.Forms;

using Welvoro;
using Welvoro.Comm.Base;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.UserControls;
using Welvoro.Comm.Gui.UtilityControls;
using Welvoro.Comm.Gui.ViewSpecs;

using Welvoro.Comm.Utils;
using Welvoro.Comm.Singletons;

using Guids = Welvoro.Comm.Guids;
using Welvoro.Comm.Gui.Utils;

namespace Welvoro.Comm.Gui.WinProxy
{
    public class ChoicePanelWinProxy : Extensions.WinFormsProxy
    {

        #region Attributes

        Panel m_cpanel;

        #endregion

        #region Proxy

        #region Proxy Properties

        public override bool CanHaveLabel { get { return false; } }
        public override bool HasVisible { get { return true; } }
        public override bool HasEnabled { get { return true; } }
        public override bool HasExpanded { get { return false; } }
        public override bool HasChecked { get { return true; } }
        public override bool HasSelected { get { return false; } }
        public override bool HasTextFont { get { return true; } }
        public override bool HasTextColor { get { return true; } }

        #endregion
        #region Proxy Methods

        protected override void constructControls()
        {
            m_cpanel = new Panel();
            m_suspendId = ControlUtilities.MonitoredSuspendLayout(m_cpanel);

            //for proper placement of tabs in a tabpage
            m_cpanel.AutoSize = true;
            // With GrowAndShrink the panel takes on the size of its contents in both directions.
            m_cpanel.AutoSizeMode = AutoSizeMode.GrowAndShrink;

            m_container = m_cpanel; m_control = m_cpanel;
            base.constructControls();
        }
        protected override void initializeControls()
        {
            // Only sets docking, without calling base.initializeControls.
            m_cpanel.Dock = DockStyle.Fill;
        }

        #region Structure

        public override void Add(IControlProxy child)
        {
            // The child is flagged as not initialized while it is added and flagged as initialized
            // again at the end.
            child.ViewSpec.IsInitialized = false;
            base.Add(child);

            // A Form child is never nested in the panel. Any other Control child becomes a child
            // control of the panel.
            if (m_control != null &&
                child.RawControl is Control &&
                !(child.RawControl is Form)) //add if not a form (eg. dialogs-fix)
            {
                ((Control)m_control).Controls.Add((Control)child.RawControl);
            }
            // AllowDrop is only ever switched on here. A child without DropEnabled does not turn
            // it off again.
            if (child.ViewSpec.DropEnabled)
            {
                ((Panel)m_control).AllowDrop = true;
            }
            child.ViewSpec.IsInitialized = true;
        }


        public override bool ActivateElement()
        {
            if (ViewSpec is ChoicePanelViewSpec)
            {
                var selectedIndex = ((ChoicePanelViewSpec)ViewSpec).SelectedIndex;
                // The index is used directly on the list of direct children. An index below zero
                // or past the end throws ArgumentOutOfRangeException.
                var child = ViewSpec.GetCommChildren<Interfaces.IViewSpec>(false)[selectedIndex];
                var rawControl = child.ControlProxy.RawControl;
                // Children share the panel, so bringing the selected one to the front puts it on
                // top of the others.
                if(rawControl is Control) { ((Control)rawControl).BringToFront(); }
            }
            return base.ActivateElement();
        }

        #endregion

        #region Display



        #endregion

        #endregion

        public override void DoLayout()
        {
            base.DoLayout();
            
            // Ends the layout suspension begun in constructControls, using the id saved there.
            ControlUtilities.MonitoredResumeLayout(m_cpanel, m_suspendId);
        }



        #endregion

    }

}
