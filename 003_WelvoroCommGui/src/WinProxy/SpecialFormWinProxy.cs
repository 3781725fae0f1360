/*
 * Shows a StandardForm described by a StandardFormViewSpec, either as a modal dialog or as a
 * modeless window. ActivateElement chooses between the two from IsModal. In the modal case it
 * forwards the dialog result to the ViewSpec through FireDialogResults. Refresh maps the spec's
 * button type onto the form's FormType.
 */
using Welvoro.Comm.Gui.Forms;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.Utils;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Specs;
using System.Windows.Forms;

namespace Welvoro.Comm.Gui.WinProxy {
    public class SpecialFormWinProxy : FormWinProxy {
        private StandardForm m_stand;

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
                return false;
            }
        }

        public override bool HasChecked {
            get {
                return true;
            }
        }

        public override bool HasSelected {
            get {
                return true;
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

        public override bool ActivateElement() {
            base.ActivateElement();

            // ShowDialog blocks until the form closes, so the result is fired only after the user
            // dismisses it; the modeless path returns at once and fires no result.
            if (((StandardFormViewSpec)ViewSpec).IsModal) {
                DialogResult result = ((StandardForm)m_control).ShowDialog();
                this.FireDialogResults(result, true);
            }
            else {
                ((StandardForm)m_control).Show();
            }

            // Both branches report success.
            return true;
        }

        public override void Refresh() {
            base.Refresh();

            if (this.m_control is StandardForm) {
                StandardForm form = (StandardForm)m_control;
                StandardFormViewSpec spec = (StandardFormViewSpec)ViewSpec;

                // CancelOk maps to OkCancel and DoneOnly to DoneOnly; any other button type leaves
                // FormType as it was.
                if (spec.FormButtonType == Interfaces.StandardFormButtonType.CancelOk) {
                    form.FormType = Forms.StandardFormTypes.OkCancel;
                }
                else if (spec.FormButtonType == Interfaces.StandardFormButtonType.DoneOnly) {
                    form.FormType = Forms.StandardFormTypes.DoneOnly;
                }
            }
        }

        /// <summary>
        /// The enum name is passed, so DialogResult.OK arrives as "OK" and DialogResult.Cancel as
        /// "Cancel".
        /// </summary>
        public virtual void FireDialogResults(DialogResult result, bool fireEvent) {
            ((StandardFormViewSpec)ViewSpec).FireDialogClosingResults(result.ToString(), fireEvent);
        }
    }
}
