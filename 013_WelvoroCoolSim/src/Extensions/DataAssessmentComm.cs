/*
 * Describes one data assessment as a document node that holds a label and a value, each with a
 * font, text and colour, plus a view type and a view status. The label and value properties carry
 * StatePropertyAttribute and share one Category, so they appear together when properties are
 * displayed by category. GetAssessmentView turns the node into a panel of two labels.
 * DataAssessmentGroupComm collects these panels into its group views.
 */
using System;
using System.ComponentModel;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Context;
using Welvoro.Comm.Base;
using Welvoro.CoolSim.Interfaces;
using System.Drawing.Design;
using System.Drawing;

namespace Welvoro.CoolSim.Extensions
{
    [Serializable()]
    public class DataAssessmentComm : DocumentComm, IDataAssessment
    {
        // Private fields bound to the public properties

        private DataAssesmementViewType m_viewType = DataAssesmementViewType.HTML;
        /// <summary>
        /// No initializer, so the status starts at the enum's zero value.
        /// </summary>
        private DataAssesmentViewStatusType m_viewStatusType;
        private string m_labelFont = string.Empty;
        private string m_labelText = string.Empty;
        /// <summary>
        /// The label defaults to black and the value to blue, so the two read apart before any
        /// colour is set.
        /// </summary>
        private Color m_labelColor = Color.Black;
        private string m_valueFont = string.Empty;
        private string m_valueText = string.Empty;
        private Color m_valueColor = Color.Blue;

        /// <summary>
        /// ViewType and ViewStatusType carry no StatePropertyAttribute or Category, unlike the
        /// label and value properties below.
        /// </summary>
        public virtual DataAssesmementViewType ViewType
        {
            get { return m_viewType; }
            set { m_viewType = value; }
        }
        public virtual DataAssesmentViewStatusType ViewStatusType
        {
            get { return m_viewStatusType; }
            set { m_viewStatusType = value; }
        }
        [StatePropertyAttribute(FieldTypes.Text), Category("DataAssessmentComm"), Description("")]
        public virtual String LabelFont
        {
            get { return m_labelFont; }
            set { m_labelFont = value; }
        }
        [StatePropertyAttribute(FieldTypes.Text), Category("DataAssessmentComm"), Description("")]
        public virtual String LabelText
        {
            get { return m_labelText; }
            set { m_labelText = value; }
        }
        /// <summary>
        /// The Color property is declared with the String50 field type, while the font and text
        /// strings use Text.
        /// </summary>
        [StatePropertyAttribute(FieldTypes.String50), Category("DataAssessmentComm"), Description("")]
        public virtual Color LabelColor
        {
            get { return m_labelColor; }
            set { m_labelColor = value; }
        }
        [StatePropertyAttribute(FieldTypes.Text), Category("DataAssessmentComm"), Description("")]
        public virtual String ValueFont
        {
            get { return m_valueFont; }
            set { m_valueFont = value; }
        }
        [StatePropertyAttribute(FieldTypes.Text), Category("DataAssessmentComm"), Description("")]
        public virtual String ValueText
        {
            get { return m_valueText; }
            set { m_valueText = value; }
        }
        [StatePropertyAttribute(FieldTypes.String50), Category("DataAssessmentComm"), Description("")]
        public virtual Color ValueColor
        {
            get { return m_valueColor; }
            set { m_valueColor = value; }
        }

        /// <summary>
        /// The assessment as a label and its value, side by side.
        /// </summary>
        public virtual IGuiSpec GetAssessmentView(ICommContext context)
        {
            // The panel takes this node's Name, while its two children get fixed names that repeat
            // in every assessment, so only the panel name tells assessments apart.
            PanelViewSpec view = new PanelViewSpec() { Name = Name };
            // Only LabelText and ValueText reach the view; fonts, colours and ViewType are not
            // applied here. For example, LabelText "Inlet" and ValueText "12" give a panel with
            // two labels showing those strings. With the empty defaults the panel still holds two
            // labels, both blank.
            view.Add(new LabelViewSpec() { Name = "Label", Label = LabelText });
            view.Add(new LabelViewSpec() { Name = "Value", Label = ValueText });
            return view;
        }
    }
}
