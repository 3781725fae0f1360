/*
 * Represents a separator line as a ToolStripSeparator that takes no children; apart from
 * construction and Add, the overridden lifecycle methods only pass through to the base class.
 */
using Welvoro.Comm.Gui.Extensions;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.Utils;
using System.Windows.Forms;

namespace Welvoro.Comm.Gui.WinProxy {
    public class SeparatorWinProxy : WinFormsProxy {

        public override bool CanHaveLabel {
            get {
                return true;
            }
        }

        public override bool HasVisible {
            get {
                return true;
            }
        }

        public override bool HasEnabled {
            get {
                return true;
            }
        }

        public override bool HasExpanded {
            get {
                return true;
            }
        }

        public override bool HasChecked {
            get {
                return true;
            }
        }

        /// <summary>
        /// HasSelected is the only capability flag this proxy reports as false.
        /// </summary>
        public override bool HasSelected {
            get {
                return false;
            }
        }

        public override bool HasTextFont {
            get {
                return true;
            }
        }

        public override bool HasTextColor {
            get {
                return true;
            }
        }

        protected override void constructControls() {
            ToolStripSeparator line = new ToolStripSeparator();

            // The separator is assigned as m_control before base.constructControls runs, so the
            // base construction already works on it.
            this.m_control = line;
            base.constructControls();
        }

        protected override void initializeControls() {
            base.initializeControls();
        }

        /// <summary>
        /// Child proxies passed here are dropped, so a separator never holds children.
        /// </summary>
        public override void Add(Interfaces.IControlProxy child) {
        }

        public override void UpdateValues() {
            base.UpdateValues();
        }

        public override void Reset() {
            base.Reset();
        }

        public override bool ActivateElement() {
            return base.ActivateElement();
        }
    }
}
