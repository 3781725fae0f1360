/*
 * A container comm that counts changes to its versioned properties, snapshots its children's
 * versions and its property values, and carries its own version, which defaults to the executing
 * assembly's version. With IsAutomaticVersioningEnabled set, each local or child property change
 * runs IncrementPropertyVersionCache. That bumps the count in m_propertyVersions, refreshes
 * m_cachedPropertyInfo and appends to m_oldPropertyValues. UpdateVersioningCache rebuilds the
 * child and property snapshots, and GetChangedChildren and GetChangedProperties read those
 * snapshots and counts back. The tracked names come from VersionedPropertyNames. When the list is
 * empty as getPropertiesAndVersions runs, refreshVersionedProperties fills it with defaults.
 */
using System;
using System.Collections.Generic;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Context;
using Welvoro.Comm.Utils;
using System.Reflection;

namespace Welvoro.Comm.Containers
{
	/// <summary>
	/// This class provides basic properties and methods for a Comm.
	/// </summary>
    public abstract class VersionedComm : ContainerComm, IVersionedComm
    {
        #region class data members

        // properties

        protected DateTime m_creationDate;
        protected DateTime m_modificationDate;
        protected List<string> m_cacheFields;

        /// <summary>
        /// Created on the first read of Version, through resetVersion.
        /// </summary>
        protected VersionComm m_version;
        /// <summary>
        /// Duplicates of each versioned child's Version, keyed by child name, taken by
        /// UpdateVersioningCache.
        /// </summary>
        protected Dictionary<string, VersionComm> m_childVersions;
        /// <summary>
        /// Change count per property name; a name absent here counts as 0.
        /// </summary>
        protected Dictionary<string, int> m_propertyVersions;
        /// <summary>
        /// Names whose changes are counted; IncrementPropertyVersionCache ignores every other name.
        /// </summary>
        protected List<string> m_versionedPropertyNames;

        /// <summary>
        /// The Version objects returned by GetChildVersion for versioned children at the last
        /// UpdateVersioningCache, keyed by child name.
        /// </summary>
        protected Dictionary<string, VersionComm> m_cachedChildrenInfo;
        /// <summary>
        /// Per name, the count and string value cached last; the value is null for non-string
        /// properties.
        /// </summary>
        protected Dictionary<string, CBPair<int, string>> m_cachedPropertyInfo;
        /// <summary>
        /// History of (name, count, value) with one entry per counted change, in order. Entries are
        /// only ever appended.
        /// </summary>
        protected List<CBTriplet<string, int, string>> m_oldPropertyValues;

        protected bool m_isAutomaticVersioningEnabled;

        #endregion

        #region properties and getSet

        [StateProperty(FieldTypes.Text)]
        public virtual string PropertyVersions 
        {
            get
            {
                // The call before the loop can fill an empty name list with the defaults, so the
                // loop then walks those. Only names that have a count are emitted. For example,
                // names Name and Description with only Description counted twice give "2", so
                // positions need not line up with VersionedPropertyNames.
                if (m_versionedPropertyNames != null)
                {
                    List<int> itemNames = new List<int>();
                    Dictionary<string, int> propsAndVersions = this.getPropertiesAndVersions();
                    foreach (string name in m_versionedPropertyNames)
                    {
                        if (m_propertyVersions.ContainsKey(name))
                        {
                            itemNames.Add(m_propertyVersions[name]);
                        }
                    }
                    return ArrayUtilities.JoinIntListByComma(itemNames);
                }
                return string.Empty;
            }
        }

        [StateProperty(FieldTypes.Text)]
        public virtual string VersionedPropertyNames 
        {
            get
            {
                if (m_versionedPropertyNames != null)
                {
                    return StringUtilities.JoinByComma(m_versionedPropertyNames);
                }
                return string.Empty;
            }
            set
            {
                // Replaces the whole tracked list. Counts and cached values for names that were
                // dropped stay in their maps.
                m_versionedPropertyNames = StringUtilities.SplitByComma(value);
            }
        }

        [StateProperty(FieldTypes.Date)]
        public virtual DateTime CreationDate
        {
            get { return m_creationDate; }
            set { m_creationDate = value; }
        }

        [StateProperty(FieldTypes.Date)]
        public virtual DateTime ModificationDate
        {
            get { return m_modificationDate; }
            set { m_modificationDate = value; }
        }

        /// <summary>
        /// MajorVersion
        /// </summary>
        /// <value>Data type: int32.</value>
        [StateProperty(FieldTypes.Integer)]
        [System.ComponentModel.Category("Version")]
        [System.ComponentModel.Description("")]
        public virtual int Major 
        {
            // Reading goes through Version, which builds the assembly-based default on first use.
            get
            {
                return this.Version.Major.Value;
            }
            set
            {
                if (this.Version != null)
                {
                    this.Version.Major.Value = value;
                }
            }
        }

        /// <summary>
        /// MinorVersion
        /// </summary>
        /// <value>Data type: int32.</value>
        [StateProperty(FieldTypes.Integer)]
        [System.ComponentModel.Category("Version")]
        [System.ComponentModel.Description("")]
        public virtual int Minor 
        {
            get
            {
                return this.Version.Minor.Value;
            }
            set
            {
                if (this.Version != null)
                {
                    this.Version.Minor.Value = value;
                }
            }
        }

        /// <summary>
        /// SubMinor
        /// </summary>
        /// <value>Data type: int32.</value>
        [StateProperty(FieldTypes.Integer)]
        [System.ComponentModel.Category("Version")]
        [System.ComponentModel.Description("")]
        public virtual int SubMinor 
        {
            get
            {
                return this.Version.SubMinor.Value;
            }
            set
            {
                if (this.Version != null)
                {
                    this.Version.SubMinor.Value = value;
                }
            }
        }

        /// <summary>
        /// Build
        /// </summary>
        /// <value>Data type: int32.</value>
        [StateProperty(FieldTypes.Integer)]
        [System.ComponentModel.Category("Version")]
        [System.ComponentModel.Description("")]
        public virtual int Build
        {
            get
            {
                return this.Version.Build.Value;
            }
            set
            {
                if (this.Version != null)
                {
                    this.Version.Build.Value = value;
                }
            }
        }

        [System.ComponentModel.Browsable(false)]
        public virtual VersionComm Version 
        { 
            get
            {
                if (m_version == null)
                {
                    this.resetVersion(this.CurrentContext);
                }
                return m_version;
            }
        }

        [StateProperty(FieldTypes.Boolean)]
        public virtual bool IsAutomaticVersioningEnabled
        {
            get { return m_isAutomaticVersioningEnabled; }
            set { m_isAutomaticVersioningEnabled = value; }
        }

        /// <summary>
        /// Checks the field rather than the property, so it stays false until Version has been
        /// read.
        /// </summary>
        public virtual bool HasVersion 
        {
            get
            {
                return (m_version != null && m_version.IsValidVersion);
            }
        }

        #endregion

        #region methods

        public VersionedComm()
        {
            m_propertyVersions = new Dictionary<string, int>();
            m_childVersions = new Dictionary<string, VersionComm>();
            m_cachedChildrenInfo = new Dictionary<string, VersionComm>();
            m_cachedPropertyInfo = new Dictionary<string, CBPair<int, string>>();
            m_oldPropertyValues = new List<CBTriplet<string, int, string>>();
            m_versionedPropertyNames = new List<string>();
            m_comparablePropertyNames = new List<string>();
            m_cacheFields = new List<string>(new string[]{ "Name", "Type"});

            // Adds the date, description, type and tag properties to the Common group and creates
            // the Versioning group for the version fields.
            m_propertiesInGroup["Common"].AddRange(new string[] { "CreationDate", "ModificationDate", "Description", "FullType", "Tag" });

            m_propertiesInGroup["Versioning"] = new List<string>(new string[] { "Major", "Minor", "SubMinor", "Build", "VersionedPropertyNames", "PropertyVersions", "IsAutomaticVersioningEnabled" });
        }

        protected virtual void resetVersion(ICommContext context)
        {
            // Replaces any previous version with the executing assembly's numbers; that assembly's
            // Revision is stored as SubMinor.
            m_version = new VersionComm();
            m_version.Major.Value = Assembly.GetExecutingAssembly().GetName().Version.Major;
            m_version.Minor.Value = Assembly.GetExecutingAssembly().GetName().Version.Minor;
            m_version.Build.Value = Assembly.GetExecutingAssembly().GetName().Version.Build;
            m_version.SubMinor.Value = Assembly.GetExecutingAssembly().GetName().Version.Revision;
            m_version.Name = "Version";
        }

        /// <summary>
        /// This gets the prop version.
        /// </summary>
        /// <param name="name"></param>
        /// <returns></returns>
        [LaunchableMethod("Concurrency")]
        public virtual int GetPropertyVersion(string name)
        {
            // Returns -1 for an untracked name, 0 for a tracked name never counted, and the count
            // otherwise; for example, after two counted changes to Name it returns 2.
            if (m_versionedPropertyNames.Contains(name))
            {
                if (m_propertyVersions.ContainsKey(name))
                {
                    return m_propertyVersions[name];
                }
                else
                {
                    return 0;
                }
            }
            return -1;
        }

        /// <summary>
        /// This gets the child version object.
        /// </summary>
        /// <param name="name"></param>
        /// <returns></returns>
        [LaunchableMethod("Concurrency")]
        public virtual VersionComm GetChildVersion(string name)
        {
            // Any child that is not an IVersionedComm, including a null lookup result, gets a
            // fresh VersionComm rather than null.
            ICommBase child = this[name];
            if (child is IVersionedComm)
            {
                return ((IVersionedComm)child).Version;
            }
            else
            {
                return new VersionComm();
            }
        }

        [LaunchableMethod("Concurrency")]
        public virtual Dictionary<string, CBPair<string, int>> GetChangedProperties(ICommContext context)
        {
            Dictionary<string, CBPair<string, int>> changedProps = new Dictionary<string, CBPair<string, int>>();

            // Names are re-read through the comma-joined property, so the index stored with each
            // entry is its position in that list. For example, "Name,Description" with only
            // Description counted gives {Description: (value, 1)}.
            List<string> propertyNames = StringUtilities.SplitByComma(this.VersionedPropertyNames);

            for (int i = 0, ic = propertyNames.Count; i < ic; i++)
            {
                string name = propertyNames[i];
                if (m_propertyVersions.ContainsKey(name) && m_propertyVersions[name] > 0)
                {
                    changedProps.Add(name, new CBPair<string, int>((string)this.GetPropertyOrAtomValue(name, true), i));
                }
            }
            return changedProps;
        }

        [LaunchableMethod("Concurrency")]
        public virtual List<CBPair<string, ICommBase>> GetChangedChildren(ICommContext context)
        {
            List<CBPair<string, ICommBase>> changedChildren = new List<CBPair<string, ICommBase>>();

            // Only direct children that are IGuidComm are considered, and each reported pair
            // carries the child's name.
            for (int i = 0; i < m_dataList.Count; i++)
            {
                ICommBase c = m_dataList[i];
                if (c is IGuidComm)
                {
                    // UpdateVersioningCache fills both caches for versioned children; a child
                    // missing from them is reported as changed.
                    VersionComm currentInfo;
                    VersionComm cachedInfo;
                    if (!m_childVersions.TryGetValue(c.Name, out currentInfo) || !m_cachedChildrenInfo.TryGetValue(c.Name, out cachedInfo) || cachedInfo != currentInfo)
                    {
                        CBPair<string, ICommBase> newComm = new CBPair<string, ICommBase>(c.Name, c);
                        changedChildren.Add(newComm);
                    }
                }
            }
            return changedChildren;
        }

        protected virtual void refreshVersionedProperties()
        {
            // Default tracked names. Assigning them replaces the list object rather than adding to
            // it.
            m_versionedPropertyNames = new List<string>(new string[] { "Name", "ReferenceId", "IsInheriting", "IsReference", "Description", "SmallIconResource"});
        }

        protected virtual Dictionary<string, int> getPropertiesAndVersions()
        {
            Dictionary<string, int> result = new Dictionary<string, int>();

            // An empty list is filled with the defaults here, so this call can change which names
            // are tracked.
            if (m_versionedPropertyNames.Count == 0)
            {
                this.refreshVersionedProperties();
            }

            foreach(string item in m_versionedPropertyNames)
            {
                if (m_propertyVersions.ContainsKey(item))
                {
                    result.Add(item, m_propertyVersions[item]);
                }
                else
                {
                    // Tracked names that were never counted appear with 0.
                    result.Add(item, 0);
                }
            }
            return result;
        }

        /// <summary>
        /// Same filter as the non-generic overload, keeping only matches that are also T.
        /// </summary>
        public virtual List<T> GetChildrenByPropertyNamesValues<T>(List<string> byNames, List<object> byVals, bool recurse)
            where T:IVersionedComm
        {
            List<T> bucket = new List<T>();
            foreach (IVersionedComm childComm in this.GetChildrenByPropertyNamesValues(byNames, byVals, recurse))
            {
                if (childComm is T)
                {
                    bucket.Add((T)childComm);
                }
            }
            return bucket;
        }

        public virtual List<IVersionedComm> GetChildrenByPropertyNamesValues(List<string> byNames, List<object> byVals, bool recurse)
        {
            List<IVersionedComm> bucket = new List<IVersionedComm>();
            foreach (IVersionedComm childComm in this.GetCommChildren<IVersionedComm>(recurse))
            {
                bool differentProps = false;
                // byNames[i] is compared with byVals[i] using object.Equals, so null matches null.
                // An empty byNames matches every child, and byVals needs at least as many entries
                // as byNames.
                for (int i = 0; i < byNames.Count; i++)
                {
                    if (!object.Equals(childComm.GetPropertyOrAtomValue(byNames[i]), byVals[i]))
                    {
                        differentProps = true;
                        break;
                    }
                }

                if (differentProps == false)
                {
                    bucket.Add(childComm);
                }
            }
            return bucket;
        }

        public override void NotifyContainerChange(string change, object info)
        {
            // Forwards the change to each direct child without calling the base implementation.
            foreach (ICommBase comm in m_dataList)
            {
                comm.NotifyContainerChange(change, info);
            }
        }

        #endregion

        #region ITransformation implementation

        [LaunchableMethod("Update")]
        public virtual void ConvertState(string state, IReporter reporter, ICommContext context)
        {
        }

        [LaunchableMethod("Update")]
        public virtual void ConvertState(Dictionary<string, object> stateMap, IReporter reporter, ICommContext context)
        {
        }

        #endregion

        #region IVersioningBase implementation

        [LaunchableMethod("Version")]
        public virtual int CompareWith(IVersionedComm other, VersionComparison compType, IReporter reporter, ICommContext context)
        {
            return -1;
        }

        [LaunchableMethod("Version")]
        public virtual void UpdateVersioningCache(ICommContext context)
        {
            // Both child snapshots are rebuilt from scratch, so children that are gone drop out.
            m_childVersions.Clear();
            m_cachedChildrenInfo.Clear();
            foreach (ICommBase comm in this.GetCommChildren<ICommBase>(false))
            {
                if (comm is IVersionedComm)
                {
                    m_childVersions[comm.Name] = (VersionComm)((IVersionedComm)comm).Version.Duplicate(context);
                    // Add throws on a repeated child name, unlike the indexer used for
                    // m_childVersions just above.
                    m_cachedChildrenInfo.Add(comm.Name, this.GetChildVersion(comm.Name));
                }
            }

            m_cachedPropertyInfo.Clear();
            // Each tracked name gets its current count (0 if never counted) and its value as a
            // string, null for non-strings. A name listed twice makes Add throw.
            foreach (string item in m_versionedPropertyNames)
            {
                int instance = GetPropertyVersion(item);
                m_cachedPropertyInfo.Add(item, new CBPair<int, string>(instance, this.GetPropertyOrAtomValue(item, true) as string));
            }
        }

        /// <summary>
        /// This action updates the cached propertyversion list after a property has been changed.
        /// </summary>
        /// <param name="name"></param>
        [LaunchableMethod("Version")]
        public virtual void UpdatePropertyVersionCache(string name)
        {
            // Refreshes a single cache entry without changing its count; untracked names are
            // ignored.
            if(m_versionedPropertyNames.Contains(name))
            {
                CBPair<int, string> newCache = new CBPair<int, string>(GetPropertyVersion(name), this.GetPropertyOrAtomValue(name, true) as string);
                if(m_cachedPropertyInfo.ContainsKey(name))
                {
                    m_cachedPropertyInfo[name] = newCache;
                }
                else
                {
                    m_cachedPropertyInfo.Add(name, newCache);
                }
            }
        }

        [LaunchableMethod("Version")]
        public virtual void IncrementPropertyVersionCache(string name)
        {
            object value = this.GetPropertyOrAtomValue(name, true);

            // Only non-empty string values count as changes; non-string values are not counted.
            if (value is string && string.IsNullOrEmpty((string)value) == false && m_versionedPropertyNames.Contains(name))
            {
                // For example, the first counted change to Name with value "A" gives count 1,
                // cache (1, "A"), and appends ("Name", 1, "A"). The next counted change makes the
                // count 2.
                if (m_propertyVersions.ContainsKey(name))
                {
                    m_propertyVersions[name] = m_propertyVersions[name] + 1;
                }
                else
                {
                    m_propertyVersions[name] = 1;
                }
                m_cachedPropertyInfo[name] = new CBPair<int, string>(m_propertyVersions[name], (string)value);
                m_oldPropertyValues.Add(new CBTriplet<string, int, string>(name, m_cachedPropertyInfo[name].First, m_cachedPropertyInfo[name].Second));
            }
        }

        #endregion

        #region IEnumerable implementation

        /// <summary>
        /// Non-generic enumeration walks the direct children list.
        /// </summary>
        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator()
        {
            return m_dataList.GetEnumerator();
        }
        
        #endregion

        protected override void onLocalPropertyChange(string name, object oldValue, object newValue)
		{
			// Base handling runs first; the change is then counted if automatic versioning is on.
			base.onLocalPropertyChange(name, oldValue, newValue);

            if (this.IsAutomaticVersioningEnabled == true)
            {
                this.IncrementPropertyVersionCache(name);
            }
		}

		protected override void onChildPropertyChanged(ICommBase obj, string name, object oldValue, object newValue)
		{
			// A child's change is counted under the child's property name, against this comm's own
			// tracked list and values. It therefore counts only if this comm tracks that name and
			// holds a non-empty string under it.
			base.onChildPropertyChanged(obj, name, oldValue, newValue);

            if (this.IsAutomaticVersioningEnabled == true)
            {
                this.IncrementPropertyVersionCache(name);
            }
		}
    }
}
