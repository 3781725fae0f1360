/*
 * Holds a serializable tree node that describes one object: its path, label, description, status,
 * version numbers and a dictionary of integer-keyed properties, plus a list of child nodes that it
 * enumerates. Property ids and names come from the ObjectProperty enum. The static constructor
 * maps them once into shared lookup tables, so a property can be read by name, by enum value or by
 * id. GetObjectData writes the fields under fixed string keys, and the serialization constructor
 * reads them back by the same keys. RecursivelyAddAllChildren fills the subtree by looking up the
 * object at ItemPath and adding one child node per contained item, recursing into each child.
 */
using System;
using System.Collections.Generic;
using System.Runtime.Serialization;

namespace Welvoro.Comm.Utils
{
    using Context;

    [Serializable]
    public class ObjectItemInfo : IObjectItemInfo, IEnumerable<IObjectItemInfo>, ISerializable
    {
        #region members
        private string m_objPath;
        private string m_objSummary;
        private int m_itemImg = -1;
        private string m_label;
        private string m_description;
        private bool m_isSelectable = true;
        private SerializableList<IObjectItemInfo> m_children;
        private ObjectItemStatusType m_objectItemStatus;
        private string m_itemKey;
        private TimeSpan m_lifeTime;
        /// <summary>
        /// Exposed only through the Updates getter and not written by GetObjectData, so a
        /// deserialized item starts with the empty list made by the default constructor.
        /// </summary>
        private List<DateTime> m_updates;
        /// <summary>
        /// Has no accessor and is only carried through GetObjectData and the serialization
        /// constructor.
        /// </summary>
        private DateTime m_creationDate;
        private int m_priority;
        private int m_majorVersion = 1;
        private int m_minorVersion;
        private int m_subminorVersion;
        private SerializableDictionary<int, object> m_itemProperties;
        /// <summary>
        /// These three tables are filled by updatePropertyNames and shared by every instance.
        /// </summary>
        protected static Dictionary<int, string> s_propIdToNames;
        protected static List<string> s_propNames;
        protected static Dictionary<string, int> s_propNamesToId;
        #endregion members

        #region accessors
        public string ItemPath {
            get { return m_objPath; }
            set { m_objPath = value; }
        }
        public string ItemSummary {
            get { return m_objSummary; }
            set { m_objSummary = value; }
        }
        virtual public int Count {
            get { return m_children.Count; }
        }
        /// <summary>
        /// The getter returns a new list and the setter copies its argument, so a caller changing
        /// either list does not change this node's children.
        /// </summary>
        virtual public List<IObjectItemInfo> Children {
            get { return new List<IObjectItemInfo>(m_children); }
            set { m_children = new SerializableList<IObjectItemInfo>(value); }
        }
        /// <summary>
        /// A get outside 0..Count-1 returns null instead of throwing; with 3 children, index 3
        /// yields null.
        /// </summary>
        virtual public IObjectItemInfo this[int index] {
            get {
                if (index < 0 || index >= this.Count)
                    return null;
                return m_children[index];
            }
            // An in-range index replaces a child and an index equal to Count appends one. Any
            // other index is ignored: with 2 children, index 2 appends and index 5 does nothing.
            set {
                if (index >= 0 && index < this.Count) {
                    IObjectItemInfo val = m_children[index];
                    m_children[index] = value;
                } else {
                    if (index == this.Count)
                        m_children.Add(value);
                }
            }
        }
        virtual public bool IsSelectable {
            get { return m_isSelectable; }
            set { m_isSelectable = value; }
        }
        virtual public int ItemImage {
            get { return m_itemImg; }
            set { m_itemImg = value; }
        }
        virtual public string ItemLabel {
            get { return m_label; }
            set { m_label = value; }
        }
        virtual public string ItemDescription {
            get { return m_description; }
            set { m_description = value; }
        }
        public ObjectItemStatusType ObjectItemStatus {
            get { return m_objectItemStatus; }
            set { m_objectItemStatus = value; }
        }
        public string ItemKey {
            get { return m_itemKey; }
            set { m_itemKey = value; }
        }
        public TimeSpan Lifetime {
            get { return m_lifeTime; }
            set { m_lifeTime = value; }
        }
        /// <summary>
        /// Returns the live list, so callers add to it directly; there is no setter.
        /// </summary>
        public List<DateTime> Updates {
            get { return m_updates; }
        }
        public int Priority {
            get { return m_priority; }
            set { m_priority = value; }
        }
        public int MajorVersion {
            get { return m_majorVersion; }
            set { m_majorVersion = value; }
        }
        public int MinorVersion {
            get { return m_minorVersion; }
            set { m_minorVersion = value; }
        }
        public int SubMinorVersion {
            get { return m_subminorVersion; }
            set { m_subminorVersion = value; }
        }
        virtual public SerializableDictionary<int, object> ItemProperties {
            get { return m_itemProperties; }
            set { m_itemProperties = value; }
        }
        #endregion accessors

        #region constructors
        /// <summary>
        /// Runs before any instance or static member is used, so the property-name tables are ready
        /// for GetPropertyName and the name-based lookups.
        /// </summary>
        static ObjectItemInfo() {
            updatePropertyNames();
        }
        /// <summary>
        /// Creates empty collections so that Count, Add, enumeration and property lookups work on a
        /// fresh item.
        /// </summary>
        public ObjectItemInfo() {
            m_children = new SerializableList<IObjectItemInfo>();
            m_updates = new List<DateTime>();
            m_itemProperties = new SerializableDictionary<int, object>();
        }
        /// <summary>
        /// Chaining to this() makes sure m_updates is not null after deserialization. ObjectSummary
        /// is found by scanning the entries, so a stream without that key still loads, while every
        /// key read with GetValue must be present or SerializationInfo throws.
        /// </summary>
        public ObjectItemInfo(SerializationInfo info, StreamingContext context) : this() {
            m_objPath = (string)info.GetValue("ObjectPath", typeof(string));
            foreach (SerializationEntry entry in info) {
                if (entry.Name == "ObjectSummary")
                    m_objSummary = (string)entry.Value;
            }
            m_itemImg = (int)info.GetValue("ImageIndex", typeof(int));
            m_label = (string)info.GetValue("Label", typeof(string));
            m_description = (string)info.GetValue("Description", typeof(string));
            m_isSelectable = (bool)info.GetValue("IsSelectable", typeof(Boolean));
            m_objectItemStatus = (Utils.ObjectItemStatusType)info.GetValue("ObjectItemStatus", typeof(Utils.ObjectItemStatusType));
            m_priority = (int)info.GetValue("Priority", typeof(int));
            m_majorVersion = (int)info.GetValue("MajorVersion", typeof(int));
            m_minorVersion = (int)info.GetValue("MinorVersion", typeof(int));
            m_subminorVersion = (int)info.GetValue("SubminorVersion", typeof(int));

            m_itemKey = (string)info.GetValue("ItemKey", typeof(string));
            m_itemImg = (int)info.GetValue("ImageIndex", typeof(int));
            // The lifetime is stored as a tick count and rebuilt here as a TimeSpan.
            m_lifeTime = new TimeSpan((long)info.GetValue("Life", typeof(long)));
            m_creationDate = (DateTime)info.GetValue("CreationeDate", typeof(DateTime));

            // These replace the empty collections created by this() with the deserialized ones.
            m_itemProperties = (SerializableDictionary<int, object>)info.GetValue("ItemProperties", typeof(SerializableDictionary<int, object>));
            m_children = (SerializableList<IObjectItemInfo>)info.GetValue("Children", typeof(SerializableList<IObjectItemInfo>));
        }
        #endregion constructors

        #region methods
        /// <summary>
        /// Each key written here must match the key the serialization constructor reads, or
        /// deserialization fails or loses that field.
        /// </summary>
        virtual public void GetObjectData(SerializationInfo info, StreamingContext context) {
            info.AddValue("ObjectPath", m_objPath);
            info.AddValue("ObjectSummary", m_objSummary);
            info.AddValue("ImageIndex", m_itemImg);
            info.AddValue("Label", m_label);
            info.AddValue("Description", m_description);
            info.AddValue("IsSelectable", m_isSelectable);
            info.AddValue("ObjectItemStatus", m_objectItemStatus);
            info.AddValue("Priority", m_priority);
            info.AddValue("MajorVersion", m_majorVersion);
            info.AddValue("MinorVersion", m_minorVersion);
            info.AddValue("SubminorVersion", m_subminorVersion);

            info.AddValue("ItemKey", m_itemKey);
            info.AddValue("Life", m_lifeTime.Ticks);
            info.AddValue("CreationeDate", m_creationDate);

            info.AddValue("ItemProperties", m_itemProperties);
            info.AddValue("Children", m_children);
        }
        /// <summary>
        /// An id with no matching enum name returns an empty string.
        /// </summary>
        public static string GetPropertyName(int property) {
            if (s_propIdToNames.ContainsKey(property))
                return s_propIdToNames[property];
            else return "";
        }
        /// <summary>
        /// Builds the tables in locals and assigns all three at the end. If two enum names parse to
        /// the same id, idToNames keeps the later name while namesToId maps both names.
        /// </summary>
        protected static void updatePropertyNames() {
            Dictionary<int, string> idToNames = new Dictionary<int, string>();
            List<string> propNames = new List<string>();
            Dictionary<string, int> namesToId = new Dictionary<string, int>();

            foreach (string s in Enum.GetNames(typeof(ObjectProperty))) {
                int propertyKey;
                propertyKey = (int)Enum<ObjectProperty>.Parse(s, false, true);
                idToNames[propertyKey] = s;
                propNames.Add(s);
                namesToId[s] = propertyKey;
            }
            s_propIdToNames = idToNames;
            s_propNames = propNames;
            s_propNamesToId = namesToId;
        }
        /// <summary>
        /// Returns the shared list itself, not a copy.
        /// </summary>
        public static List<string> GetPropertyNames() {
            return s_propNames;
        }
        /// <summary>
        /// Appends without checking for null or duplicates.
        /// </summary>
        public virtual void Add(IObjectItemInfo info) {
            m_children.Add(info);
        }
        /// <summary>
        /// An unknown name returns default(T) without consulting the item's properties.
        /// </summary>
        virtual public T GetObjectProperty<T>(string property) {
            if (s_propNamesToId.ContainsKey(property))
                return GetObjectProperty<T>(s_propNamesToId[property]);
            return default(T);
        }
        virtual public T GetObjectProperty<T>(ObjectProperty property) {
            return GetObjectProperty<T>((int)property);
        }
        /// <summary>
        /// Returns default(T) when the id is absent, when the stored value is null, or when it is
        /// not a T. For example, a stored int 5 requested as string gives null.
        /// </summary>
        virtual public T GetObjectProperty<T>(int property) {
            if (m_itemProperties.ContainsKey(property) && m_itemProperties[property] is T)
                return (T)m_itemProperties[property];
            return default(T);
        }
        /// <summary>
        /// Overwrites any value already stored under the same id.
        /// </summary>
        virtual public void SetProperty(int property, object val) {
            m_itemProperties[property] = val;
        }
        virtual public void SetProperty(ObjectProperty property, object val) {
            SetProperty((int)property, val);
        }
        virtual public void SetVersion(int major, int minor, int subminor) {
            m_majorVersion = major;
            m_minorVersion = minor;
            m_subminorVersion = subminor;
        }
        /// <summary>
        /// Lets a derived class choose the node type that RecursivelyAddAllChildren creates for
        /// each child.
        /// </summary>
        virtual protected IObjectItemInfo getNewObjectItemInfo(ICommContext context) {
            return new ObjectItemInfo();
        }
        /// <summary>
        /// If the object at ItemPath is not an IContainerComm, the method returns and the children
        /// stay unchanged. Each child gets its path, label and description before it recurses,
        /// because the recursive call looks the child up by its ItemPath. Calling this twice
        /// appends the children a second time, since Add does not check for duplicates.
        /// </summary>
        virtual public void RecursivelyAddAllChildren(ICommContext context) {
            var obj = Atoms.PathComm.FindObject(this.ItemPath, context);
            if (!(obj is Base.IContainerComm))
                return;

            Base.IContainerComm cont = (Base.IContainerComm)obj;
            foreach (Base.ICommBase cb in cont) {
                IObjectItemInfo child = getNewObjectItemInfo(context);

                child.ItemPath = new GuidPath(cb).GetPathFromLastGuid();
                child.ItemLabel = cb.Name;
                child.ItemDescription = cb.Description;
                child.IsSelectable = true;

                Add(child);

                child.RecursivelyAddAllChildren(context);
            }
        }

        /// <summary>
        /// Enumerates the live child list rather than the copy returned by Children.
        /// </summary>
        public IEnumerator<IObjectItemInfo> GetEnumerator() {
            return ((IEnumerable<IObjectItemInfo>)m_children).GetEnumerator();
        }

        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator() {
            return ((System.Collections.IEnumerable)m_children).GetEnumerator();
        }
        #endregion methods
    }
}
