/*
 * Backs a view spec that configures a tool tip with a plain Panel. The panel fills its parent,
 * grows with its content and scrolls when the content overflows. The proxy's flags report
 * visibility, enabled, checked, font and colour support, but no label.
 */
using System.Windows.Forms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Gui.Extensions;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.Utils;
using Welvoro.Comm.Gui.UtilityControls;

namespace Welvoro.Comm.Gui.WinProxy
{
    public class ToolTipWinProxy : WinFormsProxy
    {
        private Panel m_tooltippanel;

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
            get { return true; }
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
            // this is a viewspec to configure a tool tip
            m_tooltippanel = new Panel();
            // The panel is both control and container, so base code that hosts children targets
            // it.
            m_container = m_tooltippanel;
            m_control = m_tooltippanel;

            base.constructControls();
        }

        protected override void initializeControls()
        {
            // Dock, AutoSize and AutoScroll are set here; base.initializeControls is not called.
            m_tooltippanel.Dock = DockStyle.Fill;
            m_tooltippanel.AutoSize = true;
            m_tooltippanel.AutoScroll = true;
        }
    }
}
