/*
 * Groups data assessments under a title, as a document node whose view nests the views of its
 * child assessments and child groups. GetAssessmentView recurses through sub-groups, so a tree of
 * group nodes becomes a tree of group views, each labelled with its TitleText.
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
    public class DataAssessmentGroupComm : DocumentComm, IDataAssessmentGroup
    {

        // Private fields bound to the public properties
        private string m_titleFont = string.Empty;
        private string m_titleText = string.Empty;
        /// <summary>
        /// The title defaults to blue with empty font and text, so a group without a title gets an
        /// empty label.
        /// </summary>
        private Color m_titleColor = Color.Blue;

        [StatePropertyAttribute(FieldTypes.Text), Category("DataAssessmentGroupComm"), Description("")]
        public string TitleFont
        {
            get { return m_titleFont; }
            set { m_titleFont = value; }
        }

        [StatePropertyAttribute(FieldTypes.Text), Category("DataAssessmentGroupComm"), Description("")]
        public string TitleText
        {
            get { return m_titleText; }
            set { m_titleText = value; }
        }
        [StatePropertyAttribute(FieldTypes.String50), Category("DataAssessmentGroupComm"), Description("")]
        public virtual Color TitleColor
        {
            get { return m_titleColor; }
            set { m_titleColor = value; }
        }

        /// <summary>
        /// The group under its title, holding the views of its assessments and sub-groups.
        /// </summary>
        public virtual IGuiSpec GetAssessmentView(ICommContext context)
        {
            // Only TitleText reaches the view; the title font and colour are stored but not
            // applied here.
            GroupViewSpec view = new GroupViewSpec() { Name = Name, Label = TitleText };
            // All assessment children are added before any sub-group, so assessments always come
            // first within a group, whatever order the children are stored in.
            foreach (IDataAssessment item in GetCommChildren<IDataAssessment>(false))
                view.Add(item.GetAssessmentView(context));
            // Each sub-group builds its own view the same way, and the recursion stops at groups
            // that have no sub-groups.
            foreach (IDataAssessmentGroup item in GetCommChildren<IDataAssessmentGroup>(false))
                view.Add(item.GetAssessmentView(context));
            return view;
        }
    }
}
