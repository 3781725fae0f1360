/*
 * Describes one resource through plain state properties: availability, type, store, MIME string,
 * lookup path, id, users, access count, a no-cache flag and a type association. Each property is a
 * virtual pass-through to a protected field and carries a StateProperty field type. No setter
 * validates, converts or derives anything, so whatever is assigned is stored as given.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Atoms;

namespace Welvoro.Comm.Containers
{
    /// <summary>
    /// One resource of the application: where it is stored, how it is looked up and who uses it.
    /// </summary>
    public class ResourceComm : ContainerComm, IResourceComm 
    {
        /// <summary>
        /// The fields are protected, so subclasses can change values without going through the
        /// virtual properties.
        /// </summary>
        protected bool m_isAvailable;
        protected GeneralResourceTypes m_resourceType;
        protected GeneralResourceStore m_resourceStore;
        protected string m_mIME;
        protected string m_lookupPath;
        protected string m_resourceId;
        protected string m_users;
        /// <summary>
        /// Starts at 0; nothing here increments it, and the setter accepts any int, negatives
        /// included.
        /// </summary>
        protected int m_accessCount;
        protected bool m_dontCache;
        protected string m_typeAssociation;

        [StateProperty(FieldTypes.Boolean)]
        [System.ComponentModel.Category("ResourceComm")]
        public virtual bool IsAvailable { get { return m_isAvailable; } set { m_isAvailable = value; } }

        [StateProperty(FieldTypes.String50)]
        [System.ComponentModel.Category("ResourceComm")]
        public virtual GeneralResourceTypes ResourceType { get { return m_resourceType; } set { m_resourceType = value; } }

        [StateProperty(FieldTypes.String50)]
        [System.ComponentModel.Category("ResourceComm")]
        public virtual GeneralResourceStore ResourceStore { get { return m_resourceStore; } set { m_resourceStore = value; } }

        [StateProperty(FieldTypes.String50)]
        [System.ComponentModel.Category("ResourceComm")]
        public virtual string MIME { get { return m_mIME; } set { m_mIME = value; } }

        /// <summary>
        /// The only property here declared with String500.
        /// </summary>
        [StateProperty(FieldTypes.String500)]
        [System.ComponentModel.Category("ResourceComm")]
        public virtual string LookupPath { get { return m_lookupPath; } set { m_lookupPath = value; } }

        [StateProperty(FieldTypes.String255)]
        [System.ComponentModel.Category("ResourceComm")]
        public virtual string ResourceId { get { return m_resourceId; } set { m_resourceId = value; } }

        [StateProperty(FieldTypes.Text)]
        [System.ComponentModel.Category("ResourceComm")]
        public virtual string Users { get { return m_users; } set { m_users = value; } }

        [StateProperty(FieldTypes.Integer)]
        [System.ComponentModel.Category("ResourceComm")]
        public virtual int AccessCount { get { return m_accessCount; } set { m_accessCount = value; } }

        /// <summary>
        /// Starts false; this class never reads it.
        /// </summary>
        [StateProperty(FieldTypes.Boolean)]
        [System.ComponentModel.Category("ResourceComm")]
        public virtual bool DontCache { get { return m_dontCache; } set { m_dontCache = value; } }

        [StateProperty(FieldTypes.String255)]
        [System.ComponentModel.Category("ResourceComm")]
        public virtual string TypeAssociation { get { return m_typeAssociation; } set { m_typeAssociation = value; } }
    }
}
