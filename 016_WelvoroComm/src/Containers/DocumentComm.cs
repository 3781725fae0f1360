/*
 * Adds document-level behaviour on top of GuidComm: display naming, selection, property groups,
 * browsable trees, searching and editor merging. Most list-valued settings are stored as
 * List<string> fields but exposed as comma-joined string properties marked with StateProperty, so
 * they persist as text and are split back into lists on assignment. Search runs three ways: over
 * the XML of AllState with XPath, by '/'-separated paths through SearchManager, and as a resumable
 * depth-first scan driven by a SearchPacket. The browsable tree methods turn changed children and
 * properties into StateApplierContainer nodes, and getNonDatabaseFields decides which properties
 * GetValidDBFields drops. Many lifecycle hooks are empty virtual methods, so they do nothing
 * unless a subclass overrides them.
 */
using System;
using System.Collections.Generic;
using System.Collections;
using System.ComponentModel;
using System.Linq;
using System.IO;
using System.Xml;
using System.Xml.XPath;
using System.Text.RegularExpressions;

using Welvoro.Comm;

using Welvoro.Comm.Utils;
using Welvoro.Comm.Base;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Context;
using Welvoro.Comm.Singletons;

namespace Welvoro.Comm.Containers
{
    /// <summary>
    /// The document node type. Its list settings follow one pattern: the field holds the list, and
    /// the property joins or splits it by commas.
    /// </summary>
    public class DocumentComm : GuidComm, IDocumentComm
    {
        #region Explicitly Declared and Set Atoms

        protected List<int> m_lastDepthSearchPath;
        protected int m_lastDepthSearchPosition;
        protected string m_lastDepthSearchTerms;

        /// <summary>
        /// These three start null because the constructor never sets them. While a field is null,
        /// the matching getter returns the defaults from getFilterFields, getWhereByFields or
        /// getWhereByColumnFields instead.
        /// </summary>
        protected List<string> m_filterFields;
        protected List<string> m_whereByFields;
        protected List<string> m_whereByColumnFields;


        /// <summary>
        /// The constructor sets this to null, and the ListableFields setter maps a null value back
        /// to null. While it is null, ListableFields reports the defaults from getListableFields.
        /// </summary>
        protected List<string> m_locListable;

        /// <summary>
        /// Holds the path list that GetSelectionReferences passes, comma-joined, to
        /// PathComm.FindObjects.
        /// </summary>
        protected List<string> m_selectionGroups;
        protected bool m_isSelected;
        protected bool m_selectChildrenOnSelect;

        /// <summary>
        /// Maps a group name to its property names. It is persisted as a single string through
        /// PropertyGroupData and filled by AddPropertyToGroup.
        /// </summary>
        protected Dictionary<string, List<string>> m_propertyGroups;

        public ReportStage ReportStages
        {
            get { return m_reportStage; }
            set { m_reportStage = value; }
        }
        public ReportStage m_reportStage;
        public bool startReportDownload
        {
            get { return m_startReportDownload; }
            set { m_startReportDownload = value; }
        }
        public bool m_startReportDownload;


        /// <summary>
        /// UpdateDisplayName fills DisplayName by treating the comma-separated names in the data
        /// field as the arguments {0}, {1}, ... of the format string.
        /// </summary>
        protected string m_displayName;
        protected string m_displayNameFormat;
        protected string m_displayNameData;

        /// <summary>
        /// Each display-name list runs in parallel with the list above it. GetBrowsableProperties
        /// and GetBrowsableChildren read the display name at the same index, so each display-name
        /// list needs at least as many entries as its partner.
        /// </summary>
        protected List<string> m_browsableProperties;
        protected List<string> m_browsablePropertyDisplayNames;
        protected List<string> m_browsableMethods;
        protected List<string> m_browsableChildren;
        protected List<int> m_browsableChildrenVersions;
        protected List<string> m_browsableChildrenDisplayNames;
        protected bool m_isEditingCopy;

        protected int m_saveIncrement;
        protected bool m_enableSaveIncrement;


        [StateProperty(FieldTypes.String50)]
        [Category("Document"), Description("General status of document")]
        public DocumentStateTypes DocumentState
        {
            get { return m_documentState; }
            set { m_documentState = value; }
        }
        private DocumentStateTypes m_documentState;

        /// <summary>
        /// Selects which branch UpdateFromEditor takes when editor changes are brought back into
        /// this document.
        /// </summary>
        [StateProperty(FieldTypes.String50)]
        [Category("Id Info"), Description("General status of document")]
        public EditorHandlingHintType EditorHandlingHint
        {
            get { return m_editorHandlingHint; }
            set { m_editorHandlingHint = value; }
        }
        private EditorHandlingHintType m_editorHandlingHint;

        /// <summary>
        /// The templates are run through ParseField by UpdateDisplayShortInfo and
        /// UpdateDisplaySummaryInfo. Each result is cached in the matching "Last" field.
        /// </summary>
        private string m_displayShortInfoTemplate;
        private string m_displayLastShortInfo;
        private string m_displaySummaryInfoTemplate;
        private string m_displayLastSummaryInfo;

        private List<string> m_editorPropertiesHint;
        /// <summary>
        /// UpdateInSync and UpdateOutSync are empty in this class, so here these lists are only
        /// stored and persisted through their comma-joined properties.
        /// </summary>
        private List<string> m_inSyncPaths;
        private List<string> m_inSyncProperties;
        private List<string> m_outSyncPaths;
        private List<string> m_outSyncProperties;

        #endregion
        #region Explicitly Declared but General Atoms

        [Category("Id Info"), Description("")]
        [StateProperty(FieldTypes.Text)]
        public virtual string NamingStringFormat
        {
            get { return m_namingStringFormat; }
            set { m_namingStringFormat = value; }
        }
        protected string m_namingStringFormat;

        /// <summary>
        /// The backing field is declared further down with the initializer true, so a new document
        /// starts with NamingStartAtZero set.
        /// </summary>
        [Category("Id Info"), Description("")]
        [StateProperty(FieldTypes.Boolean)]
        public virtual bool NamingStartAtZero
        {
            get { return m_naamingStartAtZero; }
            set { m_naamingStartAtZero = value; }
        }

        /// <summary>
        /// The getter joins the list with commas and the setter replaces the whole list with the
        /// split result. Every comma-list property below works the same way.
        /// </summary>
        [Category("Id Info"), Description("")]
        [StateProperty(FieldTypes.Text)]
        public virtual string InSyncPaths
        {
            get { return StringUtilities.JoinByComma(m_inSyncPaths); }
            set { m_inSyncPaths = StringUtilities.SplitByComma(value); }
        }

        [Category("Id Info"), Description("")]
        [StateProperty(FieldTypes.Text)]
        public virtual string InSyncProperties
        {
            get { return StringUtilities.JoinByComma(m_inSyncProperties); }
            set { m_inSyncProperties = StringUtilities.SplitByComma(value); }
        }

        [Category("Id Info"), Description("")]
        [StateProperty(FieldTypes.Text)]
        public virtual string OutSyncPaths
        {
            get { return StringUtilities.JoinByComma(m_outSyncPaths); }
            set { m_outSyncPaths = StringUtilities.SplitByComma(value); }
        }

        [Category("Id Info"), Description("")]
        [StateProperty(FieldTypes.Text)]
        public virtual string OutSyncProperties
        {
            get { return StringUtilities.JoinByComma(m_outSyncProperties); }
            set { m_outSyncProperties = StringUtilities.SplitByComma(value); }
        }

        [Category("Id Info"), Description("")]
        [StateProperty(FieldTypes.Text)]
        public virtual string BrowsableProperties
        {
            get { return StringUtilities.JoinByComma(m_browsableProperties); }
            set { m_browsableProperties = StringUtilities.SplitByComma(value); }
        }

        [Category("Id Info"), Description("")]
        [StateProperty(FieldTypes.Text)]
        public virtual string BrowsablePropertyDisplayNames
        {
            get { return StringUtilities.JoinByComma(m_browsablePropertyDisplayNames); }
            set { m_browsablePropertyDisplayNames = StringUtilities.SplitByComma(value); }
        }

        [Category("Id Info"), Description("")]
        [StateProperty(FieldTypes.Text)]
        public virtual string BrowsableMethods
        {
            get { return StringUtilities.JoinByComma(m_browsableMethods); }
            set { m_browsableMethods = StringUtilities.SplitByComma(value); }
        }

        [Category("Id Info"), Description("")]
        [StateProperty(FieldTypes.Text)]
        public virtual string BrowsableChildren
        {
            get { return StringUtilities.JoinByComma(m_browsableChildren); }
            set { m_browsableChildren = StringUtilities.SplitByComma(value); }
        }

        [Category("Id Info"), Description("")]
        [StateProperty(FieldTypes.Text)]
        public virtual string BrowsableChildrenDisplayNames
        {
            get { return StringUtilities.JoinByComma(m_browsableChildrenDisplayNames); }
            set { m_browsableChildrenDisplayNames = StringUtilities.SplitByComma(value); }
        }

        /// <summary>
        /// When no explicit list has been set, this returns the six defaults from
        /// getListableFields. Assigning null restores that fallback.
        /// </summary>
        [Category("Id Info"), Description("")]
        [StateProperty(FieldTypes.Text)]
        public virtual string ListableFields
        {
            get
            {
                if (m_locListable != null)
                {
                    return StringUtilities.JoinByComma(m_locListable);
                }
                else
                {
                    return StringUtilities.JoinByComma(getListableFields());
                }

            }
            set
            {
                // Null is kept as null rather than being split, which is what lets the getter fall
                // back to getListableFields.
                if (value == null)
                {
                    m_locListable = null;
                    
                }
                else
                {
                    m_locListable = StringUtilities.SplitByComma(value);
                }
                
            }
        }

        /// <summary>
        /// Round-trips the whole group dictionary through DataUtilities. Assigning this replaces
        /// every group at once instead of merging.
        /// </summary>
        [Category("Id Info"), Description("")]
        [StateProperty(FieldTypes.Text)]
        public virtual string PropertyGroupData
        {
            get { return DataUtilities.GetNamedDataFromDictionary(m_propertyGroups); }
            set { m_propertyGroups = DataUtilities.GetNamedDictionaryFromString(value); }
        }
        [Category("Id Info"), Description("")]
        [StateProperty(FieldTypes.Text)]
        public virtual string SelectionGroups
        {
            get { return StringUtilities.JoinByComma(m_selectionGroups); }
            set { m_selectionGroups = StringUtilities.SplitByComma(value); }
        }

        /// <summary>
        /// Marked FullStorage, but getNonDatabaseFields still lists IsSelected, so GetValidDBFields
        /// leaves it out.
        /// </summary>
        [Category("DocumentComm"), Description("If true, this object is selected.")]
        [StateProperty(FieldTypes.Boolean, StateTypes.FullStorage)]
        public virtual bool IsSelected
        {
            get { return m_isSelected; }
            set { m_isSelected = value; }
        }

        /// <summary>
        /// The backing field is initialised to true further down, so documents can be selected
        /// individually unless this is turned off.
        /// </summary>
        [Category("DocumentComm"), Description("If true, this object can be individually selected.")]
        [StateProperty(FieldTypes.Boolean)]
        public virtual bool CanBeSelectedIndividually
        {
            get { return m_canBeSelectedIndividually; }
            set { m_canBeSelectedIndividually = value; }
        }

        [Category("DocumentComm"), Description("If true, this object's children are selected when this is selected.")]
        [StateProperty(FieldTypes.Boolean)]
        public virtual bool SelectChildrenOnSelect
        {
            get { return m_selectChildrenOnSelect; }
            set { m_selectChildrenOnSelect = value; }
        }


        /// <summary>
        /// The getter falls back to getFilterFields (just "Type") while no list has been set.
        /// GetProperListableFieldNames reads its names from here.
        /// </summary>
        [Category("DB"), Description("")]
        [StateProperty(FieldTypes.Text)]
        public virtual string FilterFields
        {
            get
            {
                if (m_filterFields != null)
                {
                    return StringUtilities.JoinByComma(m_filterFields);
                }
                else
                {
                    return StringUtilities.JoinByComma(getFilterFields());
                }

            }
            set { m_filterFields = StringUtilities.SplitByComma(value); }
        }

        [Category("DB"), Description("")]
        [StateProperty(FieldTypes.Text)]
        public virtual string WhereByFields
        {
            get
            {
                if(m_whereByFields != null)
                {
                    return StringUtilities.JoinByComma(m_whereByFields);
                }
                else
                {
                    return StringUtilities.JoinByComma(getWhereByFields());
                }
                
            }
            set { m_whereByFields = StringUtilities.SplitByComma(value); }
        }

        [Category("DB"), Description("")]
        [StateProperty(FieldTypes.Text)]
        public virtual string WhereByColumnFields
        {
            get
            {
                if (m_whereByColumnFields != null)
                {
                    return StringUtilities.JoinByComma(m_whereByColumnFields);
                }
                else
                {
                    return StringUtilities.JoinByComma(getWhereByColumnFields());
                }

            }
            set { m_whereByColumnFields = StringUtilities.SplitByComma(value); }
        }

        /// <summary>
        /// UpdateDisplayName overwrites this value, so a value assigned directly lasts only until
        /// that method runs.
        /// </summary>
        [Category("Document"), Description("")]
        [StateProperty(FieldTypes.Text)]
        public virtual string DisplayName
        {
            get { return m_displayName; }
            set { m_displayName = value; }
        }
        [Category("Document"), Description("")]
        [StateProperty(FieldTypes.Text)]
        public virtual string DisplayNameFormat
        {
            get { return m_displayNameFormat; }
            set { m_displayNameFormat = value; }
        }
        [Category("Document"), Description("")]
        [StateProperty(FieldTypes.Text)]
        public virtual string DisplayNameData
        {
            get { return m_displayNameData; }
            set { m_displayNameData = value; }
        }
        [Category("Id Info"), Description("")]
        [StateProperty(FieldTypes.Text)]
        public virtual string EditorPropertiesHint
        {
            get { return StringUtilities.JoinByComma(m_editorPropertiesHint); }
            set { m_editorPropertiesHint = StringUtilities.SplitByComma(value); }
        }

        [Category("DocumentComm"), Description("If true, .")]
        [StateProperty(FieldTypes.Boolean)]
        public virtual bool EnableSaveIncrement
        {
            get { return m_enableSaveIncrement; }
            set { m_enableSaveIncrement = value; }
        }
        [Category("DocumentComm"), Description("")]
        [StateProperty(FieldTypes.Integer)]
        public virtual int SaveIncrement
        {
            get { return m_saveIncrement; }
            set { m_saveIncrement = value; }
        }
        [Category("Document"), Description("")]
        [StateProperty(FieldTypes.Text)]
        public virtual string DisplayShortInfoTemplate
        {
            get { return m_displayShortInfoTemplate; }
            set { m_displayShortInfoTemplate = value; }
        }
        [Category("Document"), Description("")]
        [StateProperty(FieldTypes.Text)]
        public virtual string DisplayLastShortInfo
        {
            get { return m_displayLastShortInfo; }
            set { m_displayLastShortInfo = value; }
        }
        [Category("Document"), Description("")]
        [StateProperty(FieldTypes.Text)]
        public virtual string DisplaySummaryInfoTemplate
        {
            get { return m_displaySummaryInfoTemplate; }
            set { m_displaySummaryInfoTemplate = value; }
        }
        [Category("Document"), Description("")]
        [StateProperty(FieldTypes.Text)]
        public virtual string DisplayLastSummaryInfo
        {
            get { return m_displayLastSummaryInfo; }
            set { m_displayLastSummaryInfo = value; }
        }


        [Category("Document"), Description("If true, this is an archival item.")]
        [StateProperty(FieldTypes.Boolean)]
        public virtual bool IsArchivalItem
        {
            get { return m_isArchivalItem; }
            set { m_isArchivalItem = value; }
        }
        protected bool m_isArchivalItem;


        #endregion
        #region Constructors/Destructors

        /// <summary>
        /// Field initializers run before the constructor body, so both flags are true on every new
        /// instance.
        /// </summary>
        protected bool m_canBeSelectedIndividually = true;
        protected bool m_naamingStartAtZero = true;
        #endregion
        #region Public/Private methods

        /// <summary>
        /// Creates empty lists for every comma-list setting so their getters and Contains checks
        /// never see null. The filter, where-by and listable fields stay null so their defaults
        /// apply.
        /// </summary>
        public DocumentComm()
            : base()
        {

            m_locListable = null;

            m_browsableProperties = new List<string>();
            m_browsablePropertyDisplayNames = new List<string>();
            m_browsableChildren = new List<string>();
            m_browsableChildrenDisplayNames = new List<string>();
            m_browsableChildrenVersions = new List<int>();
            m_browsableMethods = new List<string>();

            // The base-class versioning flag is switched on for every document.
            m_isAutomaticVersioningEnabled = true;
            //
            // Basics of grouping, could be expanded to put this in a string and have it parse out multiple
            // groupings
            m_propertyGroups = new Dictionary<string, List<string>>();
            m_selectionGroups = new List<string>();

            m_inSyncPaths = new List<string>();
            m_inSyncProperties = new List<string>();
            m_outSyncPaths = new List<string>();
            m_outSyncProperties = new List<string>();

            // Marks the container as not stored in the database. ContainerNotStoredInDB itself is
            // also listed in getNonDatabaseFields.
            ContainerNotStoredInDB = true;
            m_editorPropertiesHint = new List<string>();
        }

        #endregion
        #region Methods

        #region Tree Utilities
        /// <summary>
        /// Expands DisplayShortInfoTemplate with ParseField in RunAsTemplateNoNewLines mode and
        /// caches the result in DisplayLastShortInfo.
        /// </summary>
        [LaunchableMethod("Document")]
        public virtual void UpdateDisplayShortInfo(ICommContext context)
        {
            DisplayLastShortInfo = ParseField(DisplayShortInfoTemplate, ParseTypes.RunAsTemplateNoNewLines, context);
        }
        /// <summary>
        /// Same as UpdateDisplayShortInfo but uses RunAsTemplate, so the summary template is parsed
        /// in the mode that keeps new lines.
        /// </summary>
        [LaunchableMethod("Document")]
        public virtual void UpdateDisplaySummaryInfo(ICommContext context)
        {
            DisplayLastSummaryInfo = ParseField(DisplaySummaryInfoTemplate, ParseTypes.RunAsTemplate, context);
        }
        
        /// <summary>
        /// For a known group it returns the stored list itself, so changes the caller makes to it
        /// change the group. An unknown group gets a new empty list that is not stored.
        /// </summary>
        [LaunchableMethod("Document")]
        public virtual List<string> GetPropertiesByGroup(string group, ICommContext context)
        {
            List<string> ret = new List<string>();
            if(m_propertyGroups.ContainsKey(group))
            {
                return m_propertyGroups[group]; 
            }
            else
            {
                return ret;
            }
        }

        /// <summary>
        /// Creates the group on first use. Duplicates are not checked, so adding "Title" twice to
        /// "Header" leaves it listed twice.
        /// </summary>
        [LaunchableMethod("Document")]
        public virtual void AddPropertyToGroup(string property, string group, ICommContext context)
        {
            if(!m_propertyGroups.ContainsKey(group))
            {
                m_propertyGroups[group] = new List<string>();
            }
            m_propertyGroups[group].Add(property);
        }


        [LaunchableMethod("Document")]
        public virtual void PostChanges(ICommContext context)
        { }

        /// <summary>
        /// Example: with DisplayNameFormat "{0} ({1})" and DisplayNameData "Title,Code", the values
        /// of Title and Code fill the slots, giving "Report (A1)". If either setting is empty,
        /// DisplayName is simply Name.
        /// </summary>
        [LaunchableMethod("Document")]
        public virtual void UpdateDisplayName(ICommContext context)
        {
            string displayName = Name;
            if (!string.IsNullOrEmpty(this.DisplayNameData) && !string.IsNullOrEmpty(DisplayNameFormat))
            {
                try
                {
                    List<string> refs = new List<string>();

                    List<string> props = StringUtilities.SplitByComma(DisplayNameData);
                    foreach(string p in props)
                    {
                        // Each value is cast to string, so every listed property or atom has to
                        // hold a string or null. string.Format prints a null argument as empty
                        // text.
                        refs.Add((string)GetPropertyOrAtomValue(p, true));
                    }

                    displayName = string.Format(DisplayNameFormat, refs.ToArray());
                }
                catch (FormatException)
                {
                    // Only FormatException is caught. An example is a format that refers to {2}
                    // when DisplayNameData lists two names, and the name then falls back to Name.
                    displayName = Name;
                }
                
            }
            DisplayName = displayName;
        }
        #endregion
        /// <summary>
        /// Resolves SelectionGroups through PathComm.FindObjects and keeps only the results that
        /// implement ISelectionComm. Any other objects found are dropped without notice.
        /// </summary>
        [LaunchableMethod("Document")]
        public virtual List<ISelectionComm> GetSelectionReferences(ICommContext context)
        {
            List<ISelectionComm> ret = new List<ISelectionComm>();
            List<ICommBase> retObjs = PathComm.FindObjects(SelectionGroups, context);
            foreach (ICommBase o in retObjs)
            {
                if (o is ISelectionComm)
                {
                    ret.Add((ISelectionComm)o);
                }
            }
            return ret;
        }

        /// <summary>
        /// The names come from FilterFields, either its explicit list or the default "Type". A name
        /// that refers to a child container is expanded into one flattened name per atom inside it.
        /// Every other name, found or not, goes through GetProperFieldName.
        /// </summary>
        [LaunchableMethod("Document")]
        public virtual List<string> GetProperListableFieldNames()
        {
            List<string> ret = new List<string>();
            List<FieldInfoPacket> props = GetAllFieldsAndType();

            List<string> filts = StringUtilities.SplitByComma(FilterFields);
            foreach (string f in filts)
            {
                if (Contains(f))
                {
                    // The indexer is only used after Contains confirms a child with this name
                    // exists.
                    object o = this[f];
                    if (o is IContainerComm)
                    {
                        ret.AddRange(getProperFieldsFromContainer("",((IContainerComm)o)));
                    }
                    else 
                    {
                        string pFld = GetProperFieldName(f);
                        ret.Add(pFld);
                    }
                }
                else
                {
                    string pFld = GetProperFieldName(f);
                    ret.Add(pFld);
                }

            }
            return ret;
        }
        [LaunchableMethod("Document")]
        public virtual void UpdateInSync(ICommContext context)
        { }
        [LaunchableMethod("Document")]
        public virtual void UpdateOutSync(ICommContext context)
        { }

        /// <summary>
        /// Recursively flattens a container into field names prefixed by the container path joined
        /// with '_'. Example: container Address holding atom City and sub-container Geo with atom
        /// Lat gives "Address_" plus the proper name of City, and "Address_Geo_" plus the proper
        /// name of Lat. Children that are neither containers nor atoms are skipped.
        /// </summary>
        protected virtual List<string> getProperFieldsFromContainer(string path, IContainerComm container)
        {
            List<string> retList = new List<string>();
            // The prefix grows by one container name at each level of recursion. Top-level callers
            // pass an empty path.
            string prefix = path + container.Name + "_";
            foreach (ICommBase o in container)
            {
                if (o is IContainerComm)
                {
                    retList.AddRange(getProperFieldsFromContainer(prefix, (IContainerComm)o));
                }
                else if (o is IAtomComm)
                {
                    string pFld = prefix + GetProperFieldName(o.Name);
               
                    retList.Add(pFld);
                }
            }
            return retList;
        }


        /// <summary>
        /// These are the defaults that ListableFields reports while no explicit list is set. The
        /// method is virtual, so subclasses can supply other defaults.
        /// </summary>
        protected virtual List<string> getListableFields()
        {
            List<string> ret = new List<string>();
            ret.Add("GUID");
            ret.Add("Name");
            ret.Add("Type");
            ret.Add("FullType");
            ret.Add("CreationDate");
            ret.Add("ModificationDate");

            return ret;
        }

        /// <summary>
        /// This is the FilterFields default, and through it the default source for
        /// GetProperListableFieldNames.
        /// </summary>
        protected virtual List<string> getFilterFields()
        {
            List<string> ret = new List<string>();
            ret.Add("Type");

            return ret;
        }
        protected virtual List<string> getWhereByFields()
        {
            List<string> ret = new List<string>();
            ret.Add("Type");

            return ret;
        }
        /// <summary>
        /// This is the WhereByColumnFields default. It matches the listable defaults name for name.
        /// </summary>
        protected virtual List<string> getWhereByColumnFields()
        {
            List<string> ret = new List<string>();
            ret.Add("GUID");
            ret.Add("Name");
            ret.Add("Type");
            ret.Add("FullType");
            ret.Add("CreationDate");
            ret.Add("ModificationDate");

            return ret;
        }

        /// <summary>
        /// After the base information, registers this document under the key "CurrentDocument".
        /// PathSearch calls this before handing the context to SearchManager.
        /// </summary>
        protected override void addContextInfo(ICommContext context)
        {
            base.addContextInfo(context);
            context.AddObjectItem("CurrentDocument", this);
        }

        /// <summary>
        /// Returns only the direct document children, because recursion is off.
        /// </summary>
        public virtual List<IDocumentComm> GetSelectableChildren(ICommContext context)
        {
            return this.GetCommChildren<IDocumentComm>(false);
        }


        #region Path and search relavent
        /// <summary>
        /// Splits the path on '/' and gathers matches for each segment in turn, then returns them
        /// all concatenated. A segment starting with '*' must carry a 36-character GUID right after
        /// it. With exactly 37 characters, the object with that GUID is added. With more, the
        /// character at index 37 is skipped and the rest is searched inside that object when it is
        /// a document. Any other segment goes to PathSearch on its own.
        /// </summary>
        public virtual List<ICommBase> Search(string path)
        {
            List<ICommBase> objects = new List<ICommBase>();
            string[] sections = path.Split(new char[] { '/' });
            foreach (string s in sections)
            {
                if (string.IsNullOrEmpty(s))
                {
                    // Empty segments come from leading, trailing or doubled slashes and are
                    // ignored.
                    continue;
                }
                if (s[0] == '*')
                {
                    // A '*' segment shorter than 37 characters makes Substring throw here. The
                    // lookup runs before the length check, so it happens for both forms.
                    string guid = s.Substring(1, 36);

                    IGuidComm gc = GetComm(guid, this.CurrentContext);
                    if (s.Length == 37 && gc != null)
                    {
                        objects.Add(gc);
                    }
                    else if (s.Length > 37)
                    {
                        // Because the path was already split on '/', the remainder can only be the
                        // rest of this one segment.
                        string remainder = s.Substring(38);
                        if (gc is IDocumentComm)
                        {
                            objects.AddRange(((IDocumentComm)gc).Search(remainder));
                        }
                    }

                }
                else
                {
                    objects.AddRange(this.PathSearch(s));
                }
            }

            return objects;
        }

        public virtual IGuidComm LocalSearch(string path)
        {
            return null;
        }

        /// <summary>
        /// Registers this document in its current context and then delegates the path to the
        /// SearchManager singleton.
        /// </summary>
        public virtual List<ICommBase> PathSearch(string path)
        {
            // The search starts from this document as the current node.
            ICommContext context = this.CurrentContext;
            addContextInfo(context);
            return SearchManager.Instance.PathSearch(path, context);
        }

        /// <summary>
        /// Returns the first match of GetChildrenByPath, or null when nothing matches.
        /// </summary>
        [LaunchableMethod("DocumentSearch")]
        public virtual ICommBase GetChildByPath(string xpath)
        {
            List<ICommBase> c = GetChildrenByPath(xpath);
            if(c.Count > 0)
            {
                return c[0];
            }
            return null;
        }

        /// <summary>
        /// Each call parses the full AllState XML again. It expands $( ) tokens in the XPath, then
        /// maps every selected node to an object through the text of its Identity child element.
        /// Nodes without Identity, with empty text, or whose id GetCommInstance cannot resolve are
        /// skipped. Malformed state XML makes LoadXml throw, and a bad expression makes SelectNodes
        /// throw.
        /// </summary>
        [LaunchableMethod("DocumentSearch")]
        public virtual List<ICommBase> GetChildrenByPath(string xpath)
        {
            string cleanPath = processString(xpath);
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(this.AllState);
            XmlNodeList nodes = doc.SelectNodes(cleanPath);

            List<ICommBase> ret = new List<ICommBase>();
            foreach (XmlNode n in nodes)
            {
                XmlNode idNode = n.SelectSingleNode("Identity");
                if (idNode != null)
                {
                    string id = idNode.InnerText;
                    if (!string.IsNullOrEmpty(id))
                    {
                        ICommBase o = CommBase.GetCommInstance(id);
                        if (o != null)
                        {
                            ret.Add(o);
                        }
                    }
                }
            }
            return ret;
        }


        /// <summary>
        /// Evaluates an XPath over the AllState XML. As with XPathNavigator.Evaluate, the result is
        /// a double, string, bool or XPathNodeIterator depending on the expression.
        /// </summary>
        [LaunchableMethod("DocumentSearch")]
        public object RunXPath(string xpath)
        {
            string cleanXPath = processString(xpath);
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(this.AllState);
            return doc.CreateNavigator().Evaluate(cleanXPath);

        }


        /// <summary>
        /// For a node-set result, returns the string value of the first node. Numeric, string or
        /// boolean results, such as count(//Item), fall through to the empty string.
        /// </summary>
        [LaunchableMethod("DocumentSearch")]
        public string RunXPathAsString(string xpath)
        {
            object o = RunXPath(xpath);
            if(o is System.Xml.XPath.XPathNodeIterator)
            {
                //Selection and text probably
                System.Xml.XPath.XPathNodeIterator iterator = (System.Xml.XPath.XPathNodeIterator)o;
                if (iterator != null)
                {
                    iterator.MoveNext();
                    return iterator.Current.Value;
                }
            }
            
            return "";
        }
        /// <summary>
        /// Collects the string value of every node in a node-set result in document order; for
        /// example, //Name yields one entry per Name element. Results that are not node-sets give
        /// an empty list.
        /// </summary>
        [LaunchableMethod("DocumentSearch")]
        public List<string> RunXPathAsStringList(string xpath)
        {
            object o = RunXPath(xpath);
            List<string> ret = new List<string>();
            if (o is System.Xml.XPath.XPathNodeIterator)
            {
                //Selection and text probably
                System.Xml.XPath.XPathNodeIterator iterator = (System.Xml.XPath.XPathNodeIterator)o;
                if (iterator != null)
                {
                    while (iterator.MoveNext())
                    {
                        ret.Add(iterator.Current.Value);
                    }
                }
                
            }
            return ret;
            
        }
        /// <summary>
        /// Walks down from getSearchStart by child name, one segment at a time, skipping empty
        /// segments. Example: { "", "Sections", "Intro" } finds Sections and then Intro inside it.
        /// The walk returns null as soon as a name is missing, and an empty array returns the start
        /// node itself.
        /// </summary>
        [LaunchableMethod("DocumentSearch")]
        public virtual ICommBase GetChildByNamePath(string[] namePath)
        {
            ICommBase descender = getSearchStart();
            foreach (string s in namePath)
            {
                if (string.IsNullOrEmpty(s))
                {
                    continue;
                }
                descender = descender.GetChildByName(s);
                if (descender == null)
                {
                    return null;
                }
            }
            return descender;
        }
        [LaunchableMethod("DocumentSearch")]
        public ICommBase GetChildByIndexPath(int[] indexPath)
        {
            return null;
        }
        #endregion
        #region Tree Extraction


        /// <summary>
        /// Writes this document to disk through CommFactory, using its current context.
        /// </summary>
        [LaunchableMethod("Document")]
        public virtual void Save(string filePath)
        {
            CommFactory.SaveCommToDisk(filePath, this, this.CurrentContext);
        }


        [LaunchableMethod("Document")]
        public virtual void OpenAndAddFileObject(string filePath)
        {
            this.LoadCommAsChild(filePath, false, this.CurrentContext);
            
        }

        #endregion
        #region Local Method

        /// <summary>
        /// Expands tokens opened by "$(" and closed by ")" through
        /// StringUtilities.ExpandEnvironment, so an XPath such as //$(Tag) has its token replaced
        /// before evaluation.
        /// </summary>
        protected virtual string processString(string path)
        {
            return StringUtilities.ExpandEnvironment(path, "$(", ")");
        }

        /// <summary>
        /// The default start point for GetChildByNamePath is this document. The method is virtual,
        /// so a subclass can start the walk elsewhere.
        /// </summary>
        protected virtual ICommBase getSearchStart()
        {
            return this;
        }
        /// <summary>
        /// Takes a matched token in the form $(Name) and looks up the inner name in Config.
        /// Example: "$(Root)" has length 7, and Substring(2, 4) gives "Root". Tokens shorter than
        /// four characters, such as "$()", return the empty string.
        /// </summary>
        public virtual string EnvironMatch(Match m)
        {
            string token = m.ToString();

            if (token.Length < 4)
            {
                return "";
            }
            string env = token.Substring(2, token.Length - 3);
            return Config.Instance.GetEnviroment(env);
        }
        #endregion

        #region Search Methods

        /// <summary>
        /// Restarts the walk at this document with an empty Path at depth 0. FoundPath, FoundPos
        /// and IsStarted are left untouched, so a packet that holds an earlier hit makes
        /// doDepthSearch resume after that hit instead of starting over.
        /// </summary>
        public virtual bool DepthSearch(SearchPacket search)
        {
            search.Path.Clear();
            search.Top = this;
            search.Current = this;
            search.CurrentDepth = 0;
            return doDepthSearch(search);
        }

        /// <summary>
        /// Works in three phases. First, it resumes from a previous hit if there is one. Next, it
        /// scans this node's own name and value pairs from the start index. Last, it recurses into
        /// child containers in index order, extending Path with each child index. The first hit
        /// records FoundPath, FoundPos and the current item, is copied back up through each parent
        /// packet, and ends the search.
        /// </summary>
        protected virtual bool doDepthSearch(SearchPacket search)
        {
            int start = 0;
            bool fnd = false;
            ICommBase self = search.Current;
            // Resume applies only to a packet that has not started yet and holds a previous hit.
            // Example: with three entries in FoundPath, nodes at depth 0 and 1 descend into child
            // FoundPath[depth], and the node at depth 2 scans its own pairs from FoundPos + 1.
            if (!search.IsStarted && search.FoundPath.Count > 0)
            {
                if(self is IContainerComm)
                {
                    if (search.CurrentDepth >= search.FoundPath.Count-1)
                    {
                        //we at the end of the found path
                        start = search.FoundPos+1;
                        search.IsStarted = true;
                    }
                    else                    
                    {
                        //otherwise decendend on to the next path
                        IContainerComm container = ((IContainerComm)self);
                        int pos = search.FoundPath[search.CurrentDepth];
                        ICommBase newSearch = container[pos];
                        SearchPacket newPack = new SearchPacket(search);
                        newPack.Current = newSearch;
                        newPack.CurrentDepth++;

                        fnd = doDepthSearch(newPack);
                        if (fnd)
                        {
                            search.FoundPath = newPack.FoundPath;
                            search.FoundPos = newPack.FoundPos;
                            return fnd;
                        }
                    }
                }
            }
            // Once set, this flag travels into every copied packet, so all nodes visited
            // afterwards scan from index 0 instead of resuming.
            search.IsStarted = true;
            

            List<CBPair<string, object>> pNames = self.GetNamesAndValues();
            for (int i = start; i < pNames.Count; i++)
            {
                CBPair<string, object> pPair = pNames[i];
                foreach (string t in search.Terms)
	           {
                    // Names are only matched when IsSearchNames is set; values are always matched.
                    // Both comparisons lower-case the text on each side, so "title" matches
                    // "Title".
                    if (search.IsSearchNames &&
                        pPair.First.ToLower().Contains(t.ToLower()))
                    {
                        // FoundPath takes the same list object as Path rather than a new one.
                        search.FoundPath = search.Path;
                        search.FoundPos = i;
                        search.FoundItems.Add(search.Current);

                        return true;
                    }
                    if (pPair.Second.ToString().ToLower().Contains(t.ToLower()))
                    {
                        search.FoundPath = search.Path;
                        search.FoundPos = i;
                        search.FoundItems.Add(search.Current);
                        return true;
                    }
                }
            }

            if(self is IContainerComm)
            {
                IContainerComm containerSelf = (IContainerComm)self;

                // Children are visited in index order. Each gets its own packet one level deeper,
                // with its index appended to Path, so a hit records the chain of indexes down to
                // the matching node.
                for(int i=0; i<containerSelf.Count; i++)
                {
                    ICommBase child = containerSelf[i];

                    SearchPacket newPack = new SearchPacket(search);
                    newPack.Current = child;
                    newPack.CurrentDepth++;
                    newPack.Path.Add(i);

                    if(doDepthSearch(newPack))
                    {
                        search.FoundPath = newPack.FoundPath;
                        search.FoundPos = newPack.FoundPos;
                        search.FoundItems = newPack.FoundItems;
                        return true;
                    }       
                }
            }

            return false;
        }
        #endregion
        /// <summary>
        /// Extends the base exclusion list with names that GetValidDBFields must drop. These
        /// include names that the comments below attribute to the base classes. Entries have to
        /// match FieldInfoPacket.FieldName exactly, and a repeated name does no harm because the
        /// list is only checked with Contains.
        /// </summary>
        protected override List<string> getNonDatabaseFields()
        {

            List<string> baseNonDBFields = base.getNonDatabaseFields();
            baseNonDBFields.Add("IsSelected");
            baseNonDBFields.Add("ListableFields");
            baseNonDBFields.Add("FilterFields");
            baseNonDBFields.Add("SelectionGroups");
            baseNonDBFields.Add("WhereByFields");
            baseNonDBFields.Add("WhereByColumnFields");
            
            baseNonDBFields.Add("BrowsableProperties");
            baseNonDBFields.Add("BrowsablePropertyDisplayNames");
            baseNonDBFields.Add("BrowsableChildren");
            baseNonDBFields.Add("BrowsableChildrenVersions");
            baseNonDBFields.Add("BrowsableChildrenDisplayNames");
            baseNonDBFields.Add("BrowsableMethods");
            baseNonDBFields.Add("CanBeSelectedIndividually");
            baseNonDBFields.Add("SelectChildrenOnSelect");
            baseNonDBFields.Add("IsEditing");
            baseNonDBFields.Add("IsArchivalItem");
            
     

            baseNonDBFields.Add("InSyncPaths");
            baseNonDBFields.Add("InSyncProperties");
            baseNonDBFields.Add("OutSyncPaths");
            baseNonDBFields.Add("OutSyncProperties");
            baseNonDBFields.Add("PropertyGroupData");
            baseNonDBFields.Add("EnableSaveIncrement");
            baseNonDBFields.Add("SaveIncrement");

            //From ListProxy
            baseNonDBFields.Add("AcceptAllPropertyChanges");
            baseNonDBFields.Add("CanAddToLibrary");
            baseNonDBFields.Add("SnapshotReferenceId");
            baseNonDBFields.Add("CacheFields");
            baseNonDBFields.Add("TableName");


            //From GuidComm
            baseNonDBFields.Add("Locked");



            //From Versionable Comm
            baseNonDBFields.Add("HasVersion");
            baseNonDBFields.Add("OverriddenOriginalRevisions");
            baseNonDBFields.Add("IsAutomaticVersioningEnabled");
            

            //From Container comm
            baseNonDBFields.Add("DisableSearchingAnyContents");
            baseNonDBFields.Add("CanCreateChildAutomatically");
            baseNonDBFields.Add("ContainerNotStoredInDB");
            baseNonDBFields.Add("DatabaseOnlyFields");
            



            baseNonDBFields.Add("IsClosingOut");

            baseNonDBFields.Add("HasBeenDisarmed");

            

            baseNonDBFields.Add("SupportedEventChainGroups");
            baseNonDBFields.Add("MatchablePropertyNames");
            return baseNonDBFields;
            
        }

        /// <summary>
        /// Keeps every field from GetAllFieldsAndType whose name is not in getNonDatabaseFields, in
        /// its original order.
        /// </summary>
        [LaunchableMethod("Document")]
        public virtual List<FieldInfoPacket> GetValidDBFields(ICommContext context)
        {
            List<FieldInfoPacket> retList = new List<FieldInfoPacket>();
            List<string> nonDB = getNonDatabaseFields();
            List<FieldInfoPacket> fields = GetAllFieldsAndType();


            foreach (FieldInfoPacket s in fields)
            {
                if (!nonDB.Contains(s.FieldName))
                {
                    retList.Add(s);
                }
            }
            return retList;
        }
        /// <summary>
        /// For each changed browsable property, splits its path and display name on '.'. For paths
        /// with more than two parts, parts from the last index down to index 2 become nested
        /// groups, and a new group is entered only when the current parent lacks one of that name.
        /// A leaf property holding the full path and its string value is added only when the owner
        /// is an IContainerComm.
        /// </summary>
        protected virtual void buildBrowsableProperties(IStateApplierContainer parent, ICommContext context)
        {
            List<CBTriplet<string, string, ICommBase>> props = GetBrowsableProperties(context);
            foreach (CBTriplet<string,string, ICommBase> aPair in props)
            {
                string propPath = aPair.First;
                string propName = aPair.Second;
                List<string> split = StringUtilities.SplitByChar(propPath, '.');
                List<string> splitDisp = StringUtilities.SplitByChar(propName, '.');

                ICommBase owner = aPair.Third;


                IStateApplierContainer currentParent = parent; 
                if(split.Count > 1)
                {
                    // Example: "A.B.C.D" first creates group D, then creates C inside it, and the
                    // display name becomes the display part at index 2. Parts 0 and 1 never become
                    // groups, and a two-part path skips the loop entirely.
                    for (int i = split.Count-1; i > 1; i--)
                    {
                        if (!currentParent.Contains(split[i]))
                        {
                            IStateApplierContainer childGroup = new StateApplierContainer();
                            childGroup.Name = split[i];
                            currentParent.Add(childGroup);
                            currentParent = childGroup;
                            propName = splitDisp[i];
                        }
                    }
                }
                if(owner is IContainerComm)
                {
                    IStateApplierProperty newProperty = new StateApplierProperty(); 
                    newProperty.Name = propName;
                    newProperty.PropertyName = propPath;
                    // The value is cast to string, so browsable properties need to hold strings or
                    // null.
                    newProperty.PropertyValue = (string)((IContainerComm)owner).GetPropertyOrAtomValue(propPath, true);
                    currentParent.Add(newProperty);
                }

                
            }
        }
        protected virtual void buildBrowsableChildren(IStateApplierContainer parent, ICommContext context)
        {
            List<CBTriplet<string,string,ICommBase>> props = GetBrowsableChildren(context);
            foreach (CBTriplet<string, string, ICommBase> aPair in props)
            {
                buildBrowsableChild(aPair.Third, aPair.Second, parent, context);
            }
        }

        /// <summary>
        /// A document child contributes its own browsable tree, and the label is not used. Any
        /// other container becomes a group named by the label that holds the trees of its direct
        /// document children. Other children add nothing.
        /// </summary>
        protected virtual void buildBrowsableChild(ICommBase child, string label, IStateApplierContainer parent, ICommContext context)
        {
            if (child is IDocumentComm)
            {
                parent.Add(((IDocumentComm)child).GetBrowsableTree(context));
            }
            else if (child is IContainerComm)
            {
                IStateApplierContainer newContainer = new StateApplierContainer();
                newContainer.Name = label;
                parent.Add(newContainer);

                IContainerComm cont = (IContainerComm)child;
                if (cont.Count > 0)
                {

                    List<IDocumentComm> docs = cont.GetCommChildren<IDocumentComm>(false);

                    foreach (IDocumentComm d in docs)
                    {
                        IStateApplierContainer tree = d.GetBrowsableTree(context);
                        newContainer.Add(tree);

                    }
                }
            }
  
        }


        /// <summary>
        /// Builds a node named after this document, adding browsable children before browsable
        /// properties, so children appear first. Child documents recurse back into this method
        /// through buildBrowsableChild.
        /// </summary>
        public virtual IStateApplierContainer GetBrowsableTree(ICommContext context)
        {
            Dictionary<string, string> props = new Dictionary<string,string>();
            Dictionary<string, string> children = new Dictionary<string,string>();
            IApplicationComm app = context.CurrentApplication;
            IStateApplierContainer node = new StateApplierContainer();
            node.Name = Name;

            buildBrowsableChildren(node, context);
            buildBrowsableProperties(node, context);
            
            return node;
        }
        public virtual IStateApplierContainer GetTasksTree(ICommContext context)
        {
            return null;
        }

        public virtual IStateApplierContainer GetSummary(ICommContext context)
        {
            return null;
        }

        /// <summary>
        /// Keeps the changed children whose names appear in BrowsableChildren. They are returned in
        /// the order GetChangedChildren reports them.
        /// </summary>
        public virtual  List<string> GetChangedBrowsableChildren(ICommContext context)
        {
            List<CBPair<string, ICommBase>> currentChildren = GetChangedChildren(context);

            List<string> changedBrowsableChildren = new List<string>();
            foreach (CBPair<string, ICommBase> cNames in currentChildren)
            {
                if (m_browsableChildren.Contains(cNames.First))
                {
                    changedBrowsableChildren.Add(cNames.First);
                }
            }
            return changedBrowsableChildren;
        }


        /// <summary>
        /// Walks BrowsableProperties in order, copying the first value of each changed entry. Names
        /// in BrowsableProperties must be unique, because a repeat makes Dictionary.Add throw.
        /// </summary>
        [LaunchableMethod("Document")]
        public virtual  Dictionary<string, string> GetChangedBrowsableProperties(ICommContext context)
        {
            Dictionary<string, CBPair<string, int>> currentProps = GetChangedProperties(context);
            Dictionary<string, string> changedBrowsableProps = new Dictionary<string, string>();

            for (int t = m_browsableProperties.Count, i=0; i < t; i++)
            {
                string s = m_browsableProperties[i];
                if (currentProps.ContainsKey(s))
                {
                    changedBrowsableProps.Add(s, currentProps[s].First);
                }
            }
            return changedBrowsableProps;
        }

        /// <summary>
        /// Returns (name, resolved display name, child) for each browsable child that has changed.
        /// The display-name template at the same index is resolved against that child rather than
        /// against this document.
        /// </summary>
        [LaunchableMethod("Document")]
        public virtual List<CBTriplet<string, string, ICommBase>> GetBrowsableChildren(ICommContext context)
        {
            List<CBTriplet<string, string, ICommBase>> ret = new List<CBTriplet<string, string, ICommBase>>();
            List<string> changedBrowseChildren = GetChangedBrowsableChildren(context);

            for (int i=0; i<this.m_browsableChildren.Count; i++)
            {
                string s = m_browsableChildren[i];
                if (changedBrowseChildren.Contains(s))
                {
                    string displayName = TemplateComm.ReplaceLocalVariablesInString(m_browsableChildrenDisplayNames[i], this[s], context);  
                    CBTriplet<string, string, ICommBase> childNames = new CBTriplet<string, string, ICommBase>(s, displayName, this[s]);
                    ret.Add(childNames);
                }
            }
            return ret;
        }
        /// <summary>
        /// Returns (property, resolved display name, this) for each browsable property that has
        /// changed. The index is kept separately from the foreach so it stays aligned with the
        /// display-name list. The template is resolved against this document.
        /// </summary>
        [LaunchableMethod("Document")]
        public virtual List<CBTriplet<string, string, ICommBase>> GetBrowsableProperties(ICommContext context)
        {
            Dictionary<string, string> changedProperties = GetChangedBrowsableProperties(context);
            List<CBTriplet<string, string, ICommBase>> propertyPairs = new List<CBTriplet<string, string, ICommBase>>(); ;
            int index = 0;
            foreach (string propertySelf in m_browsableProperties)
            {
                if(changedProperties.ContainsKey(propertySelf))
                {
                    propertyPairs.Add(new CBTriplet<string, string, ICommBase>(propertySelf, TemplateComm.ReplaceLocalVariablesInString(m_browsablePropertyDisplayNames[index], this, context), this));
                    // Removing the entry means a property can be emitted only once even if it is
                    // listed again later.
                    changedProperties.Remove(propertySelf);
                }
                index++;
            }
            return propertyPairs;
        }

        /// <summary>
        /// Appends to the caller's list without clearing it, so repeated calls accumulate results.
        /// The list must already exist.
        /// </summary>
        [LaunchableMethod("Document")]
        public virtual void GetChildDocuments<T>(ref List<T> list, bool recurse) where T : IDocumentComm
        {

            List<T> containerDocuments = this.GetCommChildren<T>(recurse);
            list.AddRange(containerDocuments);
        }
        /// <summary>
        /// Filters the direct or recursive children of type T with compare.IsMatch, keeping their
        /// order.
        /// </summary>
        [LaunchableMethod("Document")]
        public virtual List<T> GetItems<T>(IStateApplierTestRoot<T> compare, bool recurse, ICommContext context) where T : IDocumentComm
        {
            List<T> ret = new List<T>();
            List<T> children = this.GetCommChildren<T>(recurse);
            foreach (T c in children)
            {
                if (compare.IsMatch(c, context))
                {
                    ret.Add(c);
                }
            }
            return ret;
        }

        /// <summary>
        /// TreeGroupings.All takes precedence and returns every field with its value whatever the
        /// info type is. Any other group returns the five basic entries only when the Data flag is
        /// set, and an empty list otherwise.
        /// </summary>
        [LaunchableMethod("Document")]
        public virtual List<CBPair<string, object>> GetPropertiesByCategory(TreeGroupings group, TreeInfoTypes preferredInfoType, ICommContext context)
        {
            List<CBPair<string, object>> ret = new List<CBPair<string,object>>();
            if(group == TreeGroupings.All)
            {
                List<FieldInfoPacket> props = this.GetAllFieldsAndType();
                foreach (FieldInfoPacket f in props)
                {
                    ret.Add(new CBPair<string, object>(f.FieldName, f.Value));
                }
            }
            else if (preferredInfoType.HasFlag(TreeInfoTypes.Data))
            {
                ret.Add(new CBPair<string, object>("Name", this.Name));
                ret.Add(new CBPair<string, object>("GUID", this.GUID));
                ret.Add(new CBPair<string, object>("Path", this.Path));
                ret.Add(new CBPair<string, object>("Count", this.Count));
                ret.Add(new CBPair<string, object>("Type", this.Type));
            }
            return ret;
        }
        /// <summary>
        /// The protected variant ignores grouping and returns only the Data-flag branch of
        /// GetPropertiesByCategory.
        /// </summary>
        [LaunchableMethod("Document")]
        protected virtual List<CBPair<string, object>> getPropertiesByCategory(TreeInfoTypes preferredInfoType, ICommContext context)
        {
            List<CBPair<string, object>> ret = new List<CBPair<string, object>>();
            if (preferredInfoType.HasFlag(TreeInfoTypes.Data))
            {
                ret.Add(new CBPair<string, object>("Name", this.Name));
                ret.Add(new CBPair<string, object>("GUID", this.GUID));
                ret.Add(new CBPair<string, object>("Path", this.Path));
                ret.Add(new CBPair<string, object>("Count", this.Count));
                ret.Add(new CBPair<string, object>("Type", this.Type));
            }
            return ret;
        }


        /// <summary>
        /// The group argument is not read. With the Data flag set, each of the five basic
        /// properties is paired with its own name.
        /// </summary>
        public virtual List<CBPair<string, string>> GetParentSortPath(TreeGroupings group, TreeInfoTypes preferredInfoType, ICommContext context)
        {
            List<CBPair<string, string>> ret = new List<CBPair<string, string>>();
            if (preferredInfoType.HasFlag(TreeInfoTypes.Data))
            {
                ret.Add(new CBPair<string, string>("Name","Name"));
                ret.Add(new CBPair<string, string>("GUID","GUID"));
                ret.Add(new CBPair<string, string>("Path","Path"));
                ret.Add(new CBPair<string, string>("Count","Count"));
                ret.Add(new CBPair<string, string>("Type","Type"));
            }
            return ret;
        }

        /// <summary>
        /// Library lifecycle hooks. All six are empty here and only act when overridden.
        /// </summary>
        public virtual void PreInsertItemIntoLibrary(ICommContext context)
        { }
        public virtual void PostInsertItemIntoLibrary(ICommContext context)
        { }
        public virtual void PreDeleteLibraryItem(ICommContext context)
        { }
        public virtual void PostDeleteLibraryItem(ICommContext context)
        { }
        public virtual void PreAddToLibraryCatalog(ILibraryTableComm catalog, ICommContext context)
        { }
        public virtual void PostAddToLibraryCatalog(ILibraryTableComm catalog, ICommContext context)
        { }

        /// <summary>
        /// Detaches depth-first, with children before the document itself. Only direct document
        /// children are visited, but each recurses with true, so every descendant reachable through
        /// documents is detached before its parent.
        /// </summary>
        [LaunchableMethod("Document")]
        public virtual void DetachObject(bool recurse, ICommContext context)
        {
            if(recurse)
            {
                List<IDocumentComm> children = this.GetCommChildren<IDocumentComm>(false);
                foreach (IDocumentComm c in children)
                {
                    c.DetachObject(true, context);
                }
            }

            detachObject(context);
        }
        protected virtual void detachObject(ICommContext context)
        { }


        #endregion

        protected override string getCommonName()
        {
            return base.getCommonName();
            
        }

        /// <summary>
        /// Enumerates the base class data list non-generically.
        /// </summary>
        public IEnumerator GetEnumerator()
        {

            return m_dataList.GetEnumerator();
        }

        /// <summary>
        /// This overload takes the non-generic test root and always returns a new empty list.
        /// Unlike the generic overload, it is not virtual.
        /// </summary>
        public List<T> GetItems<T>(IStateApplierTestRoot compare, bool recurse, ICommContext context) where T : IDocumentComm
        {
            return new List<T>();
        }

        [LaunchableMethod("Duplication")]
        public virtual void InitializeAsCopy(IContainerComm orig, IContainerComm infoRec, ICommContext context)
        {
            
        }

        /// <summary>
        /// Called by UpdateFromEditor for CustomHandling. It is empty here, so that hint does
        /// nothing unless overridden.
        /// </summary>
        protected virtual void customUpdateFromEditor(IDocumentComm copy, ICommContext context)
        { }
        protected virtual void customUpdateForEditor(IDocumentComm copy, ICommContext context)
        { }




        public override void PostDuplicate(ICommBase from, DuplicationTypes dupType, DuplicationStatus dupStatus, IReporter reporter, ICommContext context)
        {
            base.PostDuplicate(from, dupType, dupStatus, reporter, context);   
        }
        public override void PostMergeChildren(ICommBase from, DuplicationTypes dupType, DuplicationStatus status, IReporter reporter, ICommContext context)
        {
            base.PostMergeChildren(from, dupType, status, reporter, context);
        }
        public override void PostMergeChild(ICommBase from, string childName, bool isNew, ICommContext context)
        {
            base.PostMergeChild(from, childName, isNew, context);
        }

        /// <summary>
        /// Chooses how editor changes come back according to EditorHandlingHint. DefaultHandling,
        /// CopyAll and any unlisted value call MergeWith on copy with this document and empty name
        /// lists. CopyFromStr replaces this document's State with copy's State.
        /// </summary>
        [LaunchableMethod("Document")]
        public virtual void UpdateFromEditor(IDocumentComm copy, IDocumentComm editor, ICommContext context)
        {
            Dictionary<string, object> pnames = new Dictionary<string, object>();

            switch (EditorHandlingHint)
            {
                case EditorHandlingHintType.DefaultHandling:
                    copy.MergeWith(this, MergeTypes.RemoveUnmatchedUnderDocContainers, new List<string>(), new List<string>(), editor, context);
                    break;
                case EditorHandlingHintType.CopyAll:
                    copy.MergeWith(this, MergeTypes.RemoveUnmatchedUnderDocContainers, new List<string>(), new List<string>(), editor, context);
                    break;
                case EditorHandlingHintType.CopyFromStr:
                    this.State = copy.State;
                    break;
                // Two passes over copy: the first collects every nested container of documents
                // that has no such container directly inside it, and the second clears those. Only
                // after that is copy's State taken, so copy itself is changed too.
                case EditorHandlingHintType.SkipDocumentContainers:

                    List<IContainerOfDocuments> empties = new List<IContainerOfDocuments>();
                    foreach (IContainerOfDocuments c in copy.GetCommChildren<IContainerOfDocuments>(true))
                    {
                        if (c.GetCommChildren<IContainerOfDocuments>(false).Count == 0)
                        {
                            empties.Add(c);
                        }
                    }
                    foreach (IContainerOfDocuments c in empties)
                    {
                        c.ClearAll();
                    }
                    this.State = copy.State;
                    break;
                case EditorHandlingHintType.CustomHandling:
                    //This will be done in derived classes such as EditorComm (and may not even be done here)
                    customUpdateFromEditor(copy, context);
                    break;
                default:
                    copy.MergeWith(this, MergeTypes.RemoveUnmatchedUnderDocContainers, new List<string>(), new List<string>(), editor, context);
                    break;
            }

        }


        /// <summary>
        /// Undo hook, empty in this class.
        /// </summary>
        public virtual void PostUndo(RLSnapShot next, ICommContext context)
        { }

    }
}
