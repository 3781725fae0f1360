/*
 * Window proxy for the canvas view, built on LayoutWinProxy. Its flag properties declare support
 * for visibility, enabled state, text font and text color, but no label, expanded, checked or
 * selected state. Add ignores every child it is given, so no child controls are attached through
 * this proxy. ActivateElement reports success without acting on a control.
 */
namespace Welvoro.Comm.Graphics.ViewSpec
{
    using Welvoro.Comm.Base;
    using Welvoro.Comm.Context;
    using Welvoro.Comm.Commands;
    using Welvoro.Comm.Extensions;
    using Welvoro.Comm.Specs;
    using Welvoro.Comm.Gui.ViewSpecs;
    using Welvoro.Comm.Gui.WinProxy;
    using Welvoro.Comm.Gui.Interfaces;

    using System.Drawing;
    using System.Windows.Forms;

    public class CanvasGraphicsWinProxy : LayoutWinProxy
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

        protected override void initializeControls()
        {
            IControlProxy pv = null;
            // pv stays null when the parent is not an IViewSpec, and parentControl is then null.
            if (ViewSpec.Parent is IViewSpec) pv = ((IViewSpec)ViewSpec.Parent).ControlProxy;
            System.Windows.Forms.Control parentControl = pv == null ? null : (System.Windows.Forms.Control)pv.RawControl;
        }

        public override void Add(IControlProxy child)
        {
            // don't do anything 
        }

        /// <summary>
        /// Returns true without touching any control, so any caller that asks to activate this
        /// element always sees success.
        /// </summary>
        public override bool ActivateElement()
        {
            return true;
        }
    }
}
