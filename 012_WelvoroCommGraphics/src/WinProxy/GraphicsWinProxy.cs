/*
 * Windows proxy for the graphics view, derived from LayoutWinProxy, that declares which common
 * control properties it supports. Visible, enabled, text font and text colour are reported as
 * supported; label, expanded, checked and selected are not. Added children are ignored, and
 * activation always reports success.
 */
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Base;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Graphics.ViewSpecs;
using Welvoro.Comm.Gui.WinProxy; 
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace Welvoro.Comm.Graphics.WinProxy
{
    public class GraphicsWinProxy : LayoutWinProxy 
    {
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

        /// <summary>
        /// Looks up the parent view spec's control proxy and casts its raw control to a WinForms
        /// Control.
        /// </summary>
        protected override void initializeControls()
        {

            IControlProxy parentWinProxy = null;
            if (ViewSpec.Parent is IViewSpec)
                parentWinProxy = ((IViewSpec)ViewSpec.Parent).ControlProxy;
            Control parent = (Control)parentWinProxy.RawControl;
            var spec = ViewSpec;

        }
        /// <summary>
        /// Child proxies are not attached to any control by this proxy.
        /// </summary>
        public override void Add(IControlProxy child) { }

        public override bool ActivateElement()
        {
            return true;
        }
    }
}
