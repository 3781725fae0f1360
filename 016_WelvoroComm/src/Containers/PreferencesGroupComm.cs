/*
 * Holds one group of preferences as children, plus a Visible flag, an IsVerified flag and a list
 * of child names marked as verified. GetIsAvailableForViewer offers the group to a viewer only
 * when it is verified and visible and has at least one child that is not an IStateApplierContainer
 * and whose name is in that list.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Atoms;

namespace Welvoro.Comm.Containers
{
    public class PreferencesGroupComm : ContainerComm, IPreferencesGroupComm
    {
        protected bool m_visible = true;
        /// <summary>
        /// Stored through the IsVerified state property; false until something sets it.
        /// </summary>
        protected bool m_isVerified;

        // This is to mark which preferences this tool is aware of.
        protected List<string> m_verifiedChildren;
        string m_labelPrefs;
        string m_showPrefValuesInLabel;

        #region Properties

        [StateProperty(FieldTypes.Boolean)]
        [Category("PreferencesGroupComm"), Description("If visible, then group shows up in dialog.")]
        public virtual bool Visible
        {
            get { return this.m_visible; }

            set
            {
                m_visible = value;
            }
        }

        [StateProperty(FieldTypes.Text)]
        [Category("PreferencesGroupComm"), Description("Data stored as visible fields")]
        public virtual string ListOfLabelOnly
        {
            get { return this.m_labelPrefs; }

            set { this.m_labelPrefs = value; }
        }

        [StateProperty(FieldTypes.Text)]
        [Category("PreferencesGroupComm"), Description("")]
        public virtual string ListOfShowExpandedValue
        {
            get { return this.m_showPrefValuesInLabel; }

            set { this.m_showPrefValuesInLabel = value; }
        }

        [StateProperty(FieldTypes.Boolean)]
        [Category("PreferencesGroupComm"), Description("If verified, then visible in dialog.")]
        public virtual bool IsVerified
        {
            get { return this.m_isVerified; }

            set { this.m_isVerified = value; }
        }

        [Category("PreferencesGroupComm"), Description("If verified, then visible in dialog.")]
        public virtual List<string> VerifiedChildren
        {
            // Returns a copy, so changes to the returned list leave the group's own record
            // untouched; unlike IsVerified this property has no StateProperty attribute.
            get { return new List<string>(this.m_verifiedChildren); }
        }
        #endregion

        public PreferencesGroupComm()
        {
            m_verifiedChildren = new List<string>();
        }

        #region Methods

        [LaunchableMethod("Preferences")]
        public virtual void MarkAsVerified(string name, ICommContext context)
        {
            // Duplicate names are skipped, so each name appears at most once.
            if (!m_verifiedChildren.Contains(name))
            {
                m_verifiedChildren.Add(name);
            }

            // Marking any child also marks the whole group verified.
            this.IsVerified = true;
        }

        [LaunchableMethod("Preferences")]
        public virtual void MarkAsUnverified(string name, ICommContext context)
        {
            // Unmarking a child leaves the group's IsVerified flag set, even when no verified
            // children remain.
            if (m_verifiedChildren.Contains(name))
            {
                m_verifiedChildren.Remove(name);
            }
        }

        [LaunchableMethod("PreferencesGroupComm")]
        public virtual bool GetIsChildItemVerified(string name, ICommContext context)
        {
            // A child counts as verified only while the whole group is available to a viewer.
            return this.GetIsAvailableForViewer(context) && m_verifiedChildren.Contains(name);
        }

        [LaunchableMethod("PreferencesGroupComm")]
        public virtual bool GetIsAvailableForViewer(ICommContext context)
        {
            if (IsVerified && Visible && Children.Count > 0)
            {
                foreach (var child in Children)
                {
                    // An IStateApplierContainer child never makes the group available on its own,
                    // even when its name is verified.
                    if ((!(child is IStateApplierContainer)) && m_verifiedChildren.Contains(child.Name))
                    {
                        return true;
                    }
                }
            }

            return false;
        }

        #endregion
    }
}
