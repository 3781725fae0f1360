/*
 * Wraps a WinForms CheckBox as a proxy that holds a bool and keeps the check state in step with
 * the view spec. The Checked property reads from and writes to the CheckBox, and Value, RawValue
 * and StringValue add conversions on top of Checked. When the user toggles the box,
 * cbox_CheckedChanged copies the state into the view spec and fires the checked and value-changed
 * notifications. Layout is suspended when the box is built and resumed in DoLayout, and the box
 * text shows the label only when canShowLabel allows it.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Gui.Extensions;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Gui.Utils;

namespace Welvoro.Comm.Gui.WinProxy
{
    public class BooleanWinProxy : WinFormsProxy, IValue<bool>
    {
        #region members...

        /// <summary>
        /// Stays null when a derived class has already put another control into m_control, so every
        /// use checks it first.
        /// </summary>
        CheckBox m_cbox = null;

        /// <summary>
        /// Separate from the base attach flags so the CheckedChanged handler is added and removed
        /// only once.
        /// </summary>
        bool m_isBoolAttached = false;

        [Category("DEBUG"), Description("Debugging information.")]
        public bool IsBoolAttached { get { return m_isBoolAttached; } }

        #endregion

        #region Properties...

        public override bool Checked
        {
            get
            {
                if (HasChecked && RawControl is CheckBox)
                {
                    // Reading pulls the live CheckBox state into the base value and marks it as
                    // both changed and set.
                    base.Checked = ((CheckBox)RawControl).Checked;
                    m_hasAnyChanges = true;
                    m_hasSetChecked = true;
                }

                return base.Checked;
            }
            set
            {
                // Holds the change flag from before the write; if it was false it is cleared again
                // below, so setting the value from code does not leave it marked as changed.
                bool hac = m_hasAnyChanges;

                base.Checked = value;

                if (HasChecked && RawControl is CheckBox)
                {
                    // Skips the assignment when the box already shows the requested state.
                    if (((CheckBox)RawControl).Checked != value)
                        ((CheckBox)RawControl).Checked = value;

                    m_hasSetChecked = true;

                    if (hac == false) m_hasAnyChanges = false;
                }
            }
        }

        public override bool HasScroll { get { return false; } }

        public override bool CanHaveLabel { get { return true; } }

        public override bool HasVisible { get { return true; } }
        public override bool HasEnabled { get { return true; } }

        public override bool HasExpanded { get { return false; } }
        public override bool HasChecked { get { return true; } }
        public override bool HasSelected { get { return false; } }

        public override bool HasTextFont { get { return true; } }
        public override bool HasTextColor { get { return true; } }

        #endregion

        #region IValue interface...

        public virtual bool Value 
        { 
            get { return Checked; }
            set 
            {
                Checked = value;

                // As a courtesy, check to see if the view spec is in sync too...
                if (ViewSpec.Checked != this.Checked) ViewSpec.Checked = this.Checked;
            }
        }

        public virtual object RawValue 
        { 
            get { return Value; }
            set 
            {
                // Strings "0", "false" and "no" give false, while "1", "true" and "yes" give true,
                // with the words matched case-insensitively; any other string goes through
                // bool.TryParse and becomes false when unparsable, so "maybe" yields false.
                if (value is string) 
                {
                    if ((string)value == "0" || ((string)value).ToLower() == "false" || ((string)value).ToLower() == "no") Value = false;
                    else if ((string)value == "1" || ((string)value).ToLower() == "true" || ((string)value).ToLower() == "yes") Value = true;
                    else
                    {
                        bool parsed;
                        if (bool.TryParse((string)value, out parsed) == false) Value = false;
                        else Value = parsed;
                    }
                }
                else if (value is bool) Value = (bool)value;
                else
                {
                    // Values that are neither string nor bool are converted with ToString and
                    // parsed; anything that does not parse sets false.
                    bool parsed;
                    if (bool.TryParse(value.ToString(), out parsed) == false) Value = false;
                    else Value = parsed;
                }
            }
        }

        /// <summary>
        /// Reads as exactly "True" or "False"; the setter compares case-sensitively, so only "True"
        /// sets true, and "true" or "yes" set false.
        /// </summary>
        public string StringValue
        {
            get { return Value == false ? "False" : "True"; }
            set { Value = value == "True" ? true : false; }
        }

        #endregion

        #region Methods...

        protected override void constructControls()
        {
            if (m_control == null)
            {
                m_cbox = new CheckBox();
                
                // The suspend id is kept so DoLayout can resume this same suspension.
                m_suspendId = m_cbox.MonitoredSuspendLayout();

                m_container = m_control = m_cbox;
            }

            base.constructControls();
        }

        /// <summary>
        /// Inside a grid layout the label shows only when the grid does not ignore labels and the
        /// spec does not hide it; elsewhere, or when m_cbox is null, HideLabel alone decides.
        /// </summary>
        private bool canShowLabel()
        {
            if (m_cbox != null && ViewSpec.Parent is GridLayoutViewSpec)
            {
                GridLayoutViewSpec gspec = (GridLayoutViewSpec)ViewSpec.Parent;

                if (gspec.IgnoreLabels || ((BooleanViewSpec)ViewSpec).HideLabel == true) return false;
                else return true;
            }

            return ((BooleanViewSpec)ViewSpec).HideLabel == false;
        }

        protected override void initializeControls()
        {
            // With CenterTop alignment the check mark is moved to the top-left of the box.
            if (ViewSpec.Alignment == AlignmentTypes.CenterTop) m_cbox.CheckAlign = ContentAlignment.TopLeft;

            base.initializeControls();
        }

        public override void AttachEvents(ControlProxyMethods attacher)
        {
            base.AttachEvents(attacher);
            // Requires m_cbox, so a derived proxy that built a different control attaches nothing
            // here.
            if (CanAttach() && m_isBoolAttached == false && m_cbox != null)
            {
                m_isBoolAttached = true;
                m_isActive = true;

                m_cbox.CheckedChanged += new EventHandler(cbox_CheckedChanged);
            }
        }

        public override void DetachEvents(ControlProxyMethods detacher)
        {
            base.DetachEvents(detacher);
            if (CanDetach() && m_isBoolAttached == true && m_cbox != null)
            {
                m_isBoolAttached = false;
                m_isActive = false;

                m_cbox.CheckedChanged -= new EventHandler(cbox_CheckedChanged);
            }
        }

        public override void Add(IControlProxy child)
        {
            base.Add(child);
        }

        public override bool ActivateElement()
        {
            return true;
        }

        void cbox_CheckedChanged(object sender, EventArgs e)
        {
            // When GUI updates are disabled the toggle is not passed on to the view spec.
            if (IsGuiUpdatesEnabled())
            {
                // The spec is updated between DetachEvents and AttachEvents, both called with
                // Xtra3.
                DetachEvents(ControlProxyMethods.Xtra3);

                // The spec and the local m_checked both take the live box state read through
                // Checked.
                ViewSpec.Checked = m_checked = this.Checked;
                ViewSpec.FireChecked(true);

                if (ViewSpec is IValueSpec) ((IValueSpec)ViewSpec).FireValueChanged(true);

                AttachEvents(ControlProxyMethods.Xtra3);
            }

            return;
        }

        #endregion

        public override void Reset()
        {
            base.Reset();

            // The label becomes the CheckBox's own text only when canShowLabel allows it.
            if (canShowLabel()) { if (m_cbox != null) m_cbox.Text = ViewSpec.Label; }
        }

        protected override object getNewLabel()
        {
            // Returns null when Reset shows the label as the CheckBox text; otherwise the base
            // decides.
            if (!canShowLabel()) return base.getNewLabel();
            else return null;
        }

        public override void DoLayout()
        {
            base.DoLayout();

            // Resumes the layout suspended in constructControls, using the stored id.
            if (m_cbox != null)
                m_cbox.MonitoredResumeLayout(m_suspendId);
        }
    }
}
