/*
 * Describes a dialog-style panel that starts hidden and docked to fill, with defaults for icon
 * type, layout, size, button set and start position, plus an optional auxiliary checkbox and a
 * stored dialog result. Its string properties that may be null are read back as empty strings.
 * Three Fire methods turn user actions into command events: closing results, which are also stored
 * so DialogResults returns them and are sent in Targeted mode; a button press, carrying the button
 * label; and an auxiliary checkbox change, which first writes the checked state to the
 * application's preferences under "General/DialogAuxKeys", keyed by AuxCheckboxKey. activate makes
 * the panel visible before handing over to the base class.
 */
#region Using directives

using System;
using System.Collections.Generic;
using System.ComponentModel;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Specs;

#endregion

namespace Welvoro.Comm.Gui.ViewSpecs
{
    //-------------------------------------------
    /// <summary>
    /// Summary description for StandardFormPanelViewSpec.
    /// </summary>
    public class StandardFormPanelViewSpec : DockableDocumentViewSpec
    {
        private bool                    m_controlBox = true;
        private StandardFormType        m_formType;
        private StandardFormLayout      m_formLayout;
        private StandardFormSizeType    m_formSizeType;
        private StandardFormButtonType  m_formButtonType;
        private StandardFormPositionType m_formPositionType;
        /// <summary>
        /// Null until set; the ButtonLabels getter turns that null into an empty string.
        /// </summary>
        protected string                m_buttonLabels;
        /// <summary>
        /// Used as the preference key when the auxiliary checkbox changes; it stays null unless
        /// assigned.
        /// </summary>
        protected string                m_auxCheckboxKey;
        protected string                m_auxCheckboxLabel;
        protected bool                  m_auxCheckboxIsChecked;
        protected int                   m_auxCheckBoxAssocValue;
        /// <summary>
        /// Written both by the DialogResults setter and by FireStandardPanelClosingResults.
        /// </summary>
        private string                  m_dialogResult;

        //-------------------------------------------
        /// <summary>
        /// Initializes a new instance of the StandardFormPanelViewSpec class.
        /// </summary>
        public StandardFormPanelViewSpec()
        {
            m_type = ControlTypes.StandardFormPanel;
            // The panel stays hidden until activate sets Visible to true.
            Visible = false;

            // Defaults: no icon, automatic vertical layout, medium size, Cancel/Ok buttons,
            // centered on the application.
            this.m_formType = StandardFormType.NoIcon;
            this.m_formLayout = StandardFormLayout.AutoVertical;
            m_formSizeType = StandardFormSizeType.Medium;
            m_formButtonType = StandardFormButtonType.CancelOk;
            m_formPositionType = StandardFormPositionType.ApplicationCentered;
            // A chained assignment evaluated right to left, so all four values end up as 3.
            TopMargin = BottomPadding = LeftMargin = RightMargin = 3;
            Dock = AlignmentTypes.DockFill;
        }

        [StateProperty(FieldTypes.Boolean),
        Category("StandardFormViewSpec"),
        Description("If true, dialog has control box.")]
        public virtual bool ControlBox
        {
            get { return m_controlBox; }
            set { m_controlBox = value; }
        }

        /// <summary>
        /// This enum property and the four that follow are tagged FieldTypes.Text rather than a
        /// numeric field type.
        /// </summary>
        [StateProperty(FieldTypes.Text),
        Category("StandardFormViewSpec"),
        Description("The Form type.")]
        public virtual StandardFormType FormType
        {
            get { return m_formType; }
            set { m_formType = value; }
        }

        [StateProperty(FieldTypes.Text),
        Category("StandardFormViewSpec"),
        Description("The Form Layout type.")]
        public virtual StandardFormLayout FormLayout
        {
            get { return this.m_formLayout; }
            set { this.m_formLayout = value; }
        }

        [StateProperty(FieldTypes.Text),
        Category("StandardFormViewSpec"),
        Description("The Form Layout type.")]
        public virtual StandardFormSizeType FormSizeType
        {
            get { return m_formSizeType; }
            set { m_formSizeType = value; }
        }

        [StateProperty(FieldTypes.Text),
        Category("StandardFormViewSpec"),
        Description("The Form Layout type.")]
        public virtual StandardFormButtonType FormButtonType
        {
            get { return m_formButtonType; }
            set { m_formButtonType = value; }
        }

        [StateProperty(FieldTypes.Text),
        Category("StandardFormViewSpec"),
        Description("The Form position starting type.")]
        public virtual StandardFormPositionType FormPositionType
        {
            get { return m_formPositionType; }
            set { m_formPositionType = value; }
        }

        /// <summary>
        /// FireStandardPanelAuxCheckboxChanged passes this value unchanged as the preference key,
        /// so it should be set before the checkbox can change.
        /// </summary>
        [StateProperty(FieldTypes.Text),
        Category("StandardFormViewSpec"),
        Description("The form auxilary checkbox key.")]
        public virtual string AuxCheckboxKey
        {
            get { return m_auxCheckboxKey; }
            set { m_auxCheckboxKey = value; }
        }

        [StateProperty(FieldTypes.Boolean),
        Category("StandardFormViewSpec"),
        Description("The form auxilary checkbox is checked.")]
        public virtual bool AuxCheckboxIsChecked
        {
            get { return m_auxCheckboxIsChecked; }
            set { m_auxCheckboxIsChecked = value; }
        }

        [StateProperty(FieldTypes.Text),
        Category("StandardFormViewSpec"),
        Description("The form auxilary checkbox label.")]
        public virtual string AuxCheckBoxLabel
        {
            get { return m_auxCheckboxLabel; }
            set { m_auxCheckboxLabel = value; }
        }

        [StateProperty(FieldTypes.Integer),
        Category("StandardFormViewSpec"),
        Description("The form auxilary checkbox label.")]
        public virtual int AuxCheckBoxAssocValue
        {
            get { return m_auxCheckBoxAssocValue; }
            set { m_auxCheckBoxAssocValue = value; }
        }

        [StateProperty(FieldTypes.Text),
        Category("StandardFormViewSpec"),
        Description("The Form button labels.")]
        public virtual string ButtonLabels
        {
            get
            {
                // Callers always get a string back, so an unset label list reads as empty rather
                // than null.
                if (m_buttonLabels != null)
                    return m_buttonLabels;
                else
                    return string.Empty;
            }
            set
            {
                this.m_buttonLabels = value;
            }
        }

        [StateProperty(FieldTypes.Text),
        Category("StandardFormViewSpec"),
        Description("Dialog results")]
        public virtual String DialogResults
        {
            get
            {
                // As with ButtonLabels, an unset or null result reads back as an empty string.
                if (m_dialogResult != null)
                    return m_dialogResult;
                else
                    return string.Empty;
            }
            set
            { this.m_dialogResult = value; }
        }

        protected override bool activate(ICommContext context)
        {
            // The result is fixed at true, so activation always shows the panel and always reports
            // success, whatever base.activate does.
            bool result = true;
              
            // Visible is set before the base call, so the base activation sees the panel as
            // already visible.
            Visible = result;
            base.activate(context);

            return true;
        }

        protected override void reset(ICommContext context)
        {
            base.reset(context);
        }

        protected override void rebuild(ICommContext context)
        {
            base.rebuild(context);
        }

        /// <summary>
        /// Fires the StandardPanelClosingResults event.
        /// </summary>
        public virtual void FireStandardPanelClosingResults(string results, bool fireEvent)
        {
            // Stored before and regardless of fireEvent, so DialogResults holds the new value even
            // when no event is raised.
            this.m_dialogResult = results;

            Dictionary<string, Object> data = new Dictionary<string, Object>();

            data["DialogResults"] = results;

            string target = this.buildTarget("StandardPanelClosingResults", this.CurrentContext);

            // The only event in this class built with the longer constructor: an extra empty
            // string and CommandMode.Targeted, where the other two Fire methods use the
            // four-argument form.
            CommandEventArgs args = new CommandEventArgs("StandardPanelClosingResults", target, this.CurrentContext, data, string.Empty, CommandMode.Targeted);

            FireEvent(args, fireEvent);
        }//FireStandardPanelClosingResults

        /// <summary>
        /// Fires the StandardPanelButtonPressed event.
        /// </summary>
        public virtual void FireStandardPanelButtonPressed(string label, bool fireEvent)
        {
            Dictionary<string, Object> data = new Dictionary<string, Object>();

            // Receivers read the pressed button's label under the "DialogButton" key.
            data["DialogButton"] = label;

            string target = this.buildTarget("StandardPanelButtonPressed", this.CurrentContext);

            CommandEventArgs args = new CommandEventArgs("StandardPanelButtonPressed", target, this.CurrentContext, data);

            FireEvent(args, fireEvent);
        }//FireStandardPanelButtonPressed

        public virtual void FireStandardPanelAuxCheckboxChanged(bool isChecked, bool fireEvent)
        {
            // The preferences object is looked up by name from the current application and cast
            // directly to IPreferencesComm.
            IPreferencesComm preferences = (IPreferencesComm)this.CurrentContext.CurrentApplication["Preferences"];
            // The preference is written before the event is built, so the checked state is saved
            // even when fireEvent is false.
            preferences.AddPreferenceBooleanValue("General/DialogAuxKeys",
                this.AuxCheckboxKey, isChecked, true, this.CurrentContext);

            Dictionary<string, Object> data = new Dictionary<string, Object>();

            // Receivers get the new checked state under "AuxCheckboxChecked";
            // m_auxCheckboxIsChecked itself is not updated here.
            data["AuxCheckboxChecked"] = isChecked;

            string target = this.buildTarget("StandardPanelAuxCheckboxChanged", this.CurrentContext);

            CommandEventArgs args = new CommandEventArgs("StandardPanelAuxCheckboxChanged", target, this.CurrentContext, data);

            FireEvent(args, fireEvent);
        }//FireStandardPanelAuxCheckboxChanged
    }//StandardFormPanelViewSpec
}//namespace
