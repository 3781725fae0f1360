/*
 * Wraps a WinForms RadioButton as a control proxy whose string value is the ViewSpec name while
 * the button is checked, and empty otherwise. constructControls creates the button and suspends
 * its layout. initializeControls applies docking, alignment and AutoCheck from the
 * RadioButtonViewSpec, and DoLayout resumes the layout using the id saved in m_suspendId.
 * AttachEvents and DetachEvents add and remove a single CheckedChanged handler, guarded by
 * m_radioAttached; that handler copies the checked state into the ViewSpec and raises its checked
 * and value-changed events. The Value setter detaches events around its assignment so that
 * programmatic selection does not raise those events.
 */
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.Utils;
using Welvoro.Comm.Gui.ViewSpecs;
using System;
using System.Drawing;
using System.Windows.Forms;

namespace Welvoro.Comm.Gui.WinProxy {

    public class RadioButtonWinProxy : Extensions.WinFormsProxy, IValue<string> {
        private RadioButton m_radioBtn;
        /// <summary>
        /// True while btn_CheckedChanged is subscribed; AttachEvents and DetachEvents check it, so
        /// the handler is never added twice or removed when absent.
        /// </summary>
        private bool m_radioAttached;

        [System.ComponentModel.Category("DEBUG"), System.ComponentModel.Description("Debugging information.")]
        public bool IsRadioAttached { get { return m_radioAttached; } }

        /// <summary>
        /// Because HasChecked returns true, both accessors go through the RadioButton whenever
        /// RawControl is one; otherwise they fall back to the base value.
        /// </summary>
        public override bool Checked {
            get {
                bool isChecked = base.Checked;

                if (HasChecked) {
                    if (this.RawControl is RadioButton) isChecked = ((RadioButton)RawControl).Checked;
                }

                return isChecked;
            }
            set {
                // The change flag is captured before base.Checked is assigned and cleared
                // afterwards if it was false, so a programmatic assignment does not leave
                // m_hasAnyChanges set.
                bool retainChanges = m_hasAnyChanges;
                base.Checked = value;

                if (HasChecked) {
                    if (this.RawControl is RadioButton) {
                        // The button is written only when its state differs, so no CheckedChanged
                        // is raised for a value it already has.
                        if (((RadioButton)RawControl).Checked != value) ((RadioButton)RawControl).Checked = value;
                        this.m_hasSetChecked = true;

                        if (!retainChanges) m_hasAnyChanges = false;
                    }
                }
            }
        }

        /// <summary>
        /// For example, with ViewSpec.Name "A" a checked button reads "A" and an unchecked one
        /// reads "".
        /// </summary>
        public virtual string Value {
            get {
                if (m_control is RadioButton) {
                    if (((RadioButton)m_control).Checked) return ViewSpec.Name;
                }

                return "";
            }
            set {
                // Only the button's own name selects it; any other value, including "", leaves the
                // current state as it is rather than unchecking the button.
                if (value == ViewSpec.Name) {
                    if (m_control is RadioButton) {
                        // Events are detached around the assignment so the CheckedChanged handler
                        // does not report this programmatic selection back to the ViewSpec.
                        DetachEvents(Interfaces.ControlProxyMethods.Xtra2);
                        ((RadioButton)m_control).Checked = true;
                        AttachEvents(Interfaces.ControlProxyMethods.Xtra2);
                    }
                }
            }
        }

        public virtual object RawValue {
            get {
                return Value;
            }
            set {
                // The cast means a non-string object throws InvalidCastException, while null is
                // passed to Value as is.
                Value = (string)value;
            }
        }

        public virtual string StringValue {
            get {
                return Value;
            }
            set {
                Value = value;
            }
        }

        public override bool CanInitiateDragAndDrop {
            get {
                return false;
            }
        }

        public override bool CanHaveLabel {
            get {
                return false;
            }
        }

        public override bool HasVisible {
            get {
                return true;
            }
        }

        public override bool HasDocking {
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

        /// <summary>
        /// This being true is what makes the Checked override read and write the RadioButton
        /// itself.
        /// </summary>
        public override bool HasChecked {
            get {
                return true;
            }
        }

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
            base.constructControls();
            this.m_radioBtn = new RadioButton();
            // The returned id is kept in m_suspendId and handed to MonitoredResumeLayout in
            // DoLayout, so the button's layout stays suspended from construction until that call.
            m_suspendId = ControlUtilities.MonitoredSuspendLayout(m_radioBtn);

            this.m_control = this.m_radioBtn;
        }

        public override void DetachEvents(Interfaces.ControlProxyMethods detacher) {
            base.DetachEvents(detacher);

            if (this.CanDetach() && this.m_radioAttached == true) {
                this.m_radioAttached = false;
                this.m_isActive = false;

                this.m_radioBtn.CheckedChanged -= btn_CheckedChanged;
            }
        }

        public override void AttachEvents(Interfaces.ControlProxyMethods attacher) {
            base.AttachEvents(attacher);

            if (this.CanAttach() && this.m_radioAttached == false) {
                this.m_radioAttached = true;
                this.m_isActive = true;

                this.m_radioBtn.CheckedChanged += btn_CheckedChanged;
            }
        }

        protected override void initializeControls() {
            RadioButtonViewSpec radioSpec = (RadioButtonViewSpec)this.ViewSpec;

            this.m_radioBtn.AutoSize = true;
            this.m_radioBtn.Dock = System.Windows.Forms.DockStyle.Fill;

            // Only LeftMiddle and CenterTop change TextAlign, and CenterTop maps to TopLeft; every
            // other alignment keeps the button's default.
            if (this.ViewSpec.Alignment == Comm.Specs.AlignmentTypes.LeftMiddle) {
                this.m_radioBtn.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            }

            if (this.ViewSpec.Alignment == Comm.Specs.AlignmentTypes.CenterTop) {
                this.m_radioBtn.TextAlign = System.Drawing.ContentAlignment.TopLeft;
            }

            // With ManualGroup set, AutoCheck is off, so a click does not toggle the button by
            // itself and the state has to be set in code, for example through Checked or Value.
            this.m_radioBtn.AutoCheck = !radioSpec.ManualGroup;
        }

        private void btn_Click(object sender, EventArgs e) {
            if (this.IsGuiUpdatesEnabled() == true) {
                ViewSpec.Checked = this.Checked;
                ((RadioButtonViewSpec)ViewSpec).FirePressed(true);
                if (this.ViewSpec is IValueSpec) {
                    ((IValueSpec)this.ViewSpec).FireValueChanged(true);
                }
            }
        }

        public override void Reset() {
            base.Reset();

            Control ctrl = (Control)this.m_control;

            // The label is copied only when it differs, avoiding a needless text change on an
            // AutoSize button.
            if (this.m_radioBtn.Text != ViewSpec.Label) {
                this.m_radioBtn.Text = ViewSpec.Label;
            }
        }

        private void btn_CheckedChanged(object sender, EventArgs e) {
            RadioButtonViewSpec radioSpec = (RadioButtonViewSpec)ViewSpec;

            // Nothing is reported while GUI updates are disabled or the ViewSpec is busy.
            if (this.IsGuiUpdatesEnabled() == true && ViewSpec.IsBusy == false) {
                // With DontFireUnselected, only the button that became checked reports; for
                // example, moving the selection from A to B raises CheckedChanged on both, but
                // only B updates its ViewSpec and fires.
                if (this.Checked == true || radioSpec.DontFireUnselected == false) {
                    ViewSpec.Checked = this.Checked;
                    ViewSpec.FireChecked(true);

                    if (this.ViewSpec is IValueSpec) {
                        ((IValueSpec)this.ViewSpec).FireValueChanged(true);
                    }
                }
            }
        }

        public override void DoLayout() {
            base.DoLayout();
            // Resumes the layout suspended in constructControls, after the base layout has run.
            ControlUtilities.MonitoredResumeLayout(this.m_radioBtn, m_suspendId);
        }
    }
}
