/*
 * Stores a reference holder's status, buddy id, held reference id, monitored property names and
 * their versions as text, and a last-updated time. Each is a state property whose accessors only
 * read or write their field. CanAddObject limits children to other IReferenceHolderComm objects
 * that the base DocumentComm also accepts, so holders can nest inside one another.
 */
using System;
using Welvoro.Comm.Base;
using Welvoro.Comm.Extensions;
using System.ComponentModel;
using Welvoro.Comm.Atoms;

namespace Welvoro.Comm.Containers
{
    /// <summary>
    /// This class stores the Buddy Id and the held reference Id of a tool.
    /// </summary>
    public class ReferenceHolderComm : DocumentComm, IReferenceHolderComm
    {
        #region Private_fields

        private ReferenceHolderTypes m_referenceHolderStatus;

        private DateTime m_lastUpdated;

        private string m_buddyId;

        private string m_monitoringProperties;

        private string m_monitoringPropertyVersions;

        private string m_heldReferenceId;

        #endregion Private_fields

        #region Public_Methods

        /// <summary>
        /// The type test runs first, so an object that is not a holder is rejected without
        /// consulting the base rule.
        /// </summary>
        public override bool CanAddObject(ICommBase itemComm)
        {
            return itemComm is IReferenceHolderComm && base.CanAddObject(itemComm);
        }

        #endregion Public_Methods

        #region Public_Properties

        /// <summary>
        /// Unlike the other properties here this one is not virtual, so subclasses can't override
        /// it.
        /// </summary>
        [StateProperty(FieldTypes.String50)]
        [Category("ReferenceHolder")]
        [Description("")]
        public ReferenceHolderTypes ReferenceHolderStatus
        {
            get { return m_referenceHolderStatus; }

            set { m_referenceHolderStatus = value; }
        }

        /// <summary>
        /// BuddyId reads and writes the m_buddyId field.
        /// </summary>
        [StateProperty(FieldTypes.String50)]
        [Category("ReferenceHolder")]
        [Description("")]
        public virtual string BuddyId
        {
            get { return m_buddyId; }

            set { m_buddyId = value; }
        }

        [StateProperty(FieldTypes.String50)]
        [Category("ReferenceHolder")]
        [Description("")]
        public virtual string HeldReferenceId
        {
            get { return m_heldReferenceId; }

            set { m_heldReferenceId = value; }
        }

        [StateProperty(FieldTypes.Text)]
        [Category("ReferenceHolder")]
        [Description("")]
        public virtual string MonitoringProperties
        {
            get { return m_monitoringProperties; }

            set { m_monitoringProperties = value; }
        }

        [StateProperty(FieldTypes.Text)]
        [Category("ReferenceHolder")]
        [Description("")]
        public virtual string MonitoringPropertyVersions
        {
            get { return m_monitoringPropertyVersions; }

            set { m_monitoringPropertyVersions = value; }
        }

        /// <summary>
        /// Holds DateTime.MinValue until set; nothing in this class updates it.
        /// </summary>
        [StateProperty(FieldTypes.Date)]
        [Category("ReferenceHolder")]
        [Description("")]
        public virtual DateTime LastUpdated
        {
            get { return m_lastUpdated; }

            set { m_lastUpdated = value; }
        }

        #endregion Public_Properties
    }
}
