/*
 * Exposes an image element through the WinForms proxy. It reports visibility, enabled state, text
 * font and text colour as supported, and expanded, checked and selected as unsupported.
 */
using System.Windows.Forms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.Extensions;
using Welvoro.Comm.Gui.ViewSpecs;

namespace Welvoro.Comm.Gui.WinProxy
{
    public class ImageWinProxy : WinFormsProxy
    {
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
        /// Adds nothing to the base construction.
        /// </summary>
        protected override void constructControls()
        {
            base.constructControls();
        }
    }
}
