/*
 * A radio-button view spec on top of StringViewSpec whose raw value is either a checked state or a
 * string. setRawValue accepts a bool, which sets the control's checked state, or a string equal to
 * the spec's Name, which goes to the control as its raw value. getRawValue and getRawStringValue
 * return the checked state when the requesting comm is a BoolComm, and the control's value
 * otherwise. FirePressed wraps the value and the checked state in a "Pressed" event aimed at this
 * spec and its buddy.
 */
using System.Collections.Generic;
using System.ComponentModel;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;

namespace Welvoro.Comm.Gui.ViewSpecs
{
    public class RadioButtonViewSpec : StringViewSpec
    {
        #region Protected Members
        /// <summary>
        /// Flag is true if the radio button is the only one in its group.
        /// </summary>
        protected bool m_manualGroup = false;
        protected bool m_dontFireUnselected = true;
        #endregion

        #region Public Properties
        /// <summary>
        /// Gets or sets the flag indicating whether the radio button is the only one in its group.
        /// </summary>
        [StateProperty(FieldTypes.Boolean), CategoryAttribute("RadioButtonViewSpec"), Description("")]
        public bool ManualGroup
        {
            get { return m_manualGroup; }
            set { m_manualGroup = value; }
        }

        /// <summary>
        /// Gets or sets the flag indicating whether the "Unselected" method should be called when another radio in the same group is checked.
        /// </summary>
        [StateProperty(FieldTypes.Boolean), CategoryAttribute("RadioButtonViewSpec"), Description("")]
        public bool DontFireUnselected
        {
            get { return m_dontFireUnselected; }
            set { m_dontFireUnselected = value; }
        }
        #endregion

        #region Constructor
        /// <summary>
        /// Constructor for the RadioButtonSpec.
        /// </summary>
        public RadioButtonViewSpec()
        {
            m_type = ControlTypes.RadioButton;
            this.Alignment = AlignmentTypes.RightMiddle;
            m_setAutoSizeAtLayout = true;
        }
        #endregion

        #region Protected Methods
        protected override bool setRawValue(object raw, ICommContext context)
        {
            // The control is set first and Checked is then read back from it, so the spec mirrors
            // what the control holds.
            if(raw is bool)
            {
                ControlProxy.Checked = (bool)raw;
                Checked = ControlProxy.Checked;
                return true;
            }
            else if(this.Name == (string)raw)
            {
                ((IValue)ControlProxy).RawValue = raw;
                // Only a string equal to Name is applied. raw must be a bool, a string or null,
                // because any other type fails the cast in the condition above.
                return true;
            }
            // Any other string is rejected and the control is left unchanged.
            return false;
        }

        protected override object getRawValue(ICommBase orig, ICommContext context) 
        { 
            // A BoolComm requester receives a bool rather than the string value.
            if(orig is BoolComm)
                return ControlProxy.Checked;
            return ((IValue)ControlProxy).RawValue;
        }

        protected override string getRawStringValue(ICommBase orig, ICommContext context)
        {
            // Produces "True" or "False", the same text bool.ToString() gives.
            if(orig is BoolComm)
            {
                if(ControlProxy.Checked)
                    return "True";
                return "False";
            }
            return ((IValue)ControlProxy).StringValue;
        }

        #endregion

        #region Public Methods
        public virtual void FirePressed(bool fireEvent)
        {
            Dictionary<string, object> data = new Dictionary<string, object>();
            // The data is filled only when the control implements IValue; otherwise the event
            // carries an empty dictionary.
            if (ControlProxy is IValue)
            {
                data["Value"] = ((IValue)ControlProxy).StringValue;
                data["Checked"] = ControlProxy.Checked;
            }

            // The target is the GUID alone, or "GUID,BuddyId" when a buddy is set, so both can
            // receive the event.
            string target = GUID;
            if (!string.IsNullOrEmpty(BuddyId))
                target = target + "," + BuddyId;
            CommandEventArgs e = new CommandEventArgs("Pressed", target, CurrentContext, data);
            FireEvent(e, fireEvent);
        }
        #endregion
    }
}
