/*
 * Defines an abstract container whose identity is a trimmed, lower-cased GUID string, registered
 * in a process-wide static cache of weak wrappers so that GetComm can find any live instance by
 * GUID, with registered library comms searched as a fallback. The GUID setter settles clashes with
 * IDs already in use, either by generating a fresh one or by parking the requested value in
 * LooselyBasedOnReferenceId. Locked and IsReference together act as a write gate on indexers,
 * add/remove, state loading and property updates. A comm can point at another through ReferenceId:
 * UpdateReference merges the referenced comm's content in while keeping identity and overridden
 * properties, and the duplication helpers set the editing, reference and inheriting flags through
 * DuplicateStatusInformer. The recursive field collector flattens atom children into dotted paths
 * for database storage, and cache keys and generated C# code are built from the same field data.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Text;
using System.IO;

using Welvoro.Comm.Utils;
using Welvoro.Comm.Base;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Context;

namespace Welvoro.Comm.Containers
{
/// <summary>
/// The static members below are shared by every subclass instance, so GUID registration and lookup
/// work across all comm types at once.
/// </summary>
public abstract class GuidComm : VersionedComm, IGuidComm
{
  #region atts
      /// <summary>
      /// Allows for faster lookup of comms via guid.
      /// Used NonCached as well to sort out duplicate comm issues
      /// </summary>
      public const long c_maxCachedObjects = 1000000;
      /// <summary>
      /// Keys are the normalised GUIDs stored by the GUID setter; values are weak wrappers, so
      /// HasGuid treats an entry whose object has been collected as absent, although the key stays
      /// until closeOut removes it.
      /// </summary>
      static Dictionary< string, WeakGuidComm > m_guidCache = null;

      /// <summary>
      /// Each ILibraryComm instance adds itself once, from the GUID setter. GetComm searches these
      /// libraries in insertion order when the weak cache misses, and the list holds the libraries
      /// directly, not through weak wrappers.
      /// </summary>
      static List< ILibraryComm > m_libraryCache = null;
      /// <summary>
      /// GUID of the object this one is an editing copy of; DuplicateStatusInformer fills it for
      /// ForEditing duplicates, and a non-empty value makes IsEditingDuplicate return true.
      /// </summary>
      private string m_guidEditing;
      private string m_guid;
      /// <summary>
      /// GUID of the comm this one mirrors; getReferencedComm resolves it through GetComm, and
      /// changing it raises the pending-update flag.
      /// </summary>
      private string m_referenceId = string.Empty;

      /// <summary>
      /// Besides being set directly, this receives the value the GUID setter refused, when the
      /// object already had a GUID, AutoOverwrite was off and the value was empty or owned by
      /// another live object.
      /// </summary>
      private string m_looselyBasedOnReferenceId = string.Empty;
      /// <summary>
      /// Fallback reference: getReferencedComm tries it only when ReferenceId is empty or fails to
      /// resolve.
      /// </summary>
      private string m_snapshotReferenceId = string.Empty;
      /// <summary>
      /// Defaults to true. A guid child with its own storage is inlined into the parent's field
      /// list only when this is false, and makeChildGuidsAsReferences only converts children where
      /// it is false.
      /// </summary>
      private bool m_canAddToLibrary = true;
      
      private AtomLists.VersionComm m_referenceVersion;
      private string m_scratch;
      /// <summary>
      /// Combined with IsReference, this blocks indexer writes, child add/remove, LoadCommAsChild,
      /// setState copying and, unless AcceptAllPropertyChanges is set, property updates.
      /// </summary>
      private bool m_locked;
      /// <summary>
      /// Table where the object is stored in db.
      /// </summary>
      protected string m_tableName;
      /// <summary>
      /// Setting this to true also sets Locked; setting it back to false leaves Locked as it was.
      /// </summary>
      private bool m_isReference;
      private bool m_isEditingReference;
      private bool m_isEditing;
      /// <summary>
      /// Decides the GUID setter's handling of an empty or already-taken value when the object
      /// already has a GUID: true generates a new GUID, false keeps the current one.
      /// </summary>
      private bool m_autoOverwrite;
      private bool m_isInherted;
      
      /// <summary>
      /// Names of properties overrriden when inheriting (copying non-null 
      ///    properties of inherited object).
      /// </summary>
      protected List<string> m_overridden;
      /// <summary>
      /// Copies of values of the overridden properties.
      /// </summary>
      protected List<string> m_overriddenValues;
      /// <summary>
      /// Serialised as a comma list through OverriddenOriginalRevisions; the shown code only reads
      /// and writes it through that property.
      /// </summary>
      protected List<int> m_overriddenRevision;
      /// <summary>
      /// When empty, NonDatabaseFields falls back to the defaults from getNonDatabaseFields.
      /// </summary>
      protected List<string> m_nonDatabaseFields;
      /// <summary>
      /// When true, CanUpdateProperty allows every property, whatever the lock, reference or
      /// inheritance state.
      /// </summary>
      protected bool m_acceptAllPropertyChanges;
      protected string m_smallIconResource;
      
      private static object m_syncRoot;
      
      private Dictionary<string, IAtomComm> m_verify;
      private bool m_pendingReferenceUpdate;
      private bool m_isFromEditorUpdate;

  #endregion
  #region props

      /// <summary>
      /// Stored in state, so a comm loaded with this flag set stays open to every property change,
      /// even when locked.
      /// </summary>
      [StateProperty(FieldTypes.Boolean)]
      public virtual bool AcceptAllPropertyChanges 
      {
        get {
          return m_acceptAllPropertyChanges; }
        set {
          m_acceptAllPropertyChanges = value; }}

      [System.ComponentModel.Category("Id Info")]
      [System.ComponentModel.Description("")]
      [StateProperty(FieldTypes.Boolean)]
      public virtual bool IsReference 
      {
        get {
          return m_isReference; }
        // Becoming a reference forces Locked on, which makes a reference read-only through the
        // Can* checks and the indexers.
        set {
          m_isReference = value;
          if (m_isReference) {
            Locked = true; }}}

      [System.ComponentModel.Category("Id Info")]
      [System.ComponentModel.Description("")]
      [StateProperty(FieldTypes.Boolean)]
      public virtual bool IsEditingReference 
      {
        get {
          return m_isEditingReference; }
        set {
          m_isEditingReference = value; }}

      /// <summary>
      /// While inheriting with a non-empty overridden list, CanUpdateProperty accepts only the
      /// listed properties, and UpdateReference keeps their current values over the reference's.
      /// </summary>
      [System.ComponentModel.Category("Id Info")]
      [System.ComponentModel.Description("")]
      [StateProperty(FieldTypes.Boolean)]
      public virtual bool IsInheriting 
      {
        get {
          return m_isInherted; }
        set {
          m_isInherted = value; }}

      [System.ComponentModel.Category("Id Info")]
      [System.ComponentModel.Description("")]
      [StateProperty(FieldTypes.Boolean)]
      public virtual bool IsEditing 
      {
        get {
          return m_isEditing; }
        set {
          m_isEditing = value; }}

      /// <summary>
      /// Read only by the GUID setter, when it resolves an empty or clashing value on an object
      /// that already has a GUID.
      /// </summary>
      [System.ComponentModel.Category("Id Info")]
      [System.ComponentModel.Description("")]
      [StateProperty(FieldTypes.Boolean)]
      public virtual bool AutoOverwrite
      {
        get
        {
          return m_autoOverwrite;
        }
        set
        {
          m_autoOverwrite = value;
        }
      }

      /// <summary>
      /// Also controls whether getAllSubFieldsAndType flattens a self-stored guid child into this
      /// comm's fields: it does so only when this is false.
      /// </summary>
      [System.ComponentModel.Category("Id Info")]
      [System.ComponentModel.Description("")]
      [StateProperty(FieldTypes.Boolean)]
      public virtual bool CanAddToLibrary 
      {
        get {
          return m_canAddToLibrary; }
        set {
          m_canAddToLibrary = value; }}
      
      /// <summary>
      /// Used by getReferencedComm as a second candidate after ReferenceId.
      /// </summary>
      [System.ComponentModel.Category("Id Info")]
      [System.ComponentModel.Description("")]
      [StateProperty(FieldTypes.GUID)]
      public virtual string SnapshotReferenceId 
      {
        get {
          return m_snapshotReferenceId; }
        set {
          m_snapshotReferenceId = value; }}
          
      /// <summary>
      /// Holds the original's GUID on an editing copy; IsEditingDuplicate only tests whether it is
      /// non-empty.
      /// </summary>
      [System.ComponentModel.Category("Id Info")]
      [System.ComponentModel.Description("")]
      [StateProperty(FieldTypes.GUID)]
      public virtual string EditingId
      {
        get
        {
          return m_guidEditing;
        }
        set
        {
          m_guidEditing = value;
        }
      }

      [System.ComponentModel.Category("Id Info")]
      [System.ComponentModel.Description("")]
      [StateProperty(FieldTypes.GUID)]
      public virtual string ReferenceId
      {
        get
        {
          return m_referenceId;
        }
        set
        {
          // The pending flag is raised only on a real change, so assigning the same ID again keeps
          // whatever flag state exists; UpdateReference clears it.
          if (m_referenceId != value)
            m_pendingReferenceUpdate = true;
          m_referenceId = value;
        }
      }
      
      [System.ComponentModel.Category("Id Info")]
      [System.ComponentModel.Description("")]
      [StateProperty(FieldTypes.GUID)]
      public virtual string LooselyBasedOnReferenceId {
        get {
          return m_looselyBasedOnReferenceId; }
        set {
          m_looselyBasedOnReferenceId = value; }}

      /// <summary>
      /// Comma-joined view of m_cacheFields, which drives GetCacheKey and GetCachePivot; reading it
      /// while the list is null creates an empty list, so the result is an empty join.
      /// </summary>
      [System.ComponentModel.Category("Property Managment")]
      [System.ComponentModel.Description("")]
      [StateProperty(FieldTypes.Text)]
      public virtual string CacheFields {
        get {
          if (m_cacheFields == null)
            m_cacheFields = new List<string>();
          return StringUtilities.JoinByComma(m_cacheFields); }
        set {
          m_cacheFields = StringUtilities.SplitByComma(value); }}

      /// <summary>
      /// Comma-joined names matching m_overriddenValues by index, as AddOverriddenProperty keeps
      /// them in step.
      /// </summary>
      [System.ComponentModel.Category("Property Managment")]
      [System.ComponentModel.Description("")]
      [StateProperty(FieldTypes.Text)]
      public virtual string OverriddenProperties {
        get {
          if (m_overridden == null)
            m_overridden = new List<string>();
          return StringUtilities.JoinByComma(m_overridden); }
        set {
          m_overridden = StringUtilities.SplitByComma(value); }}

      [System.ComponentModel.Category("Property Managment")]
      [System.ComponentModel.Description("")]
      [StateProperty(FieldTypes.Text)]
      public virtual string OverriddenOriginalRevisions {
        get {
          if (m_overriddenRevision == null)
            m_overriddenRevision = new List<int>();
          return ArrayUtilities.JoinIntListByComma(m_overriddenRevision); }
        set
        {
          m_overriddenRevision = ArrayUtilities.SplitIntListByComma(value);
        }
      }

      /// <summary>
      /// Uses the encoded join and split pair, unlike the plain comma helpers used for property
      /// names, because these are free-form values.
      /// </summary>
      [System.ComponentModel.Category("Property Managment")]
      [System.ComponentModel.Description("")]
      [StateProperty(FieldTypes.Text)]
      public virtual string OverriddenOriginalValues
      {
        get
        {
          if (m_overriddenValues == null)
            m_overriddenValues = new List<string>();
          return StringUtilities.JoinByCommaEncoded(m_overriddenValues);
        }
        set
        {
          m_overriddenValues = StringUtilities.SplitByCommaEncoded(value);
        }
      }
      
      [StateProperty(FieldTypes.Text)]
      [System.ComponentModel.Category("GuidComm")]
      [System.ComponentModel.Description("")]
      public virtual string SmallIconResource {
        get {
          return m_smallIconResource; }
        set {
          // The old value is captured before assignment, so the change event carries both values;
          // GuidComm_PropertyChange then bumps versions if this name is versioned.
          string old = m_smallIconResource;
          m_smallIconResource = value;
          invokePropertyChange("SmallIconResource", old, m_smallIconResource);
        }
      }

      [StateProperty(FieldTypes.Text, StateTypes.InternalProcessing)]
      [System.ComponentModel.Category("GuidComm")]
      [System.ComponentModel.Description("")]
      public virtual string NonDatabaseFields {
        get {
          // An explicitly set list wins; otherwise the subclass default from getNonDatabaseFields
          // is reported.
          if (m_nonDatabaseFields != null && m_nonDatabaseFields.Count > 0) {
            return Welvoro.Comm.Utils.StringUtilities.JoinByComma(m_nonDatabaseFields); }
          return Welvoro.Comm.Utils.StringUtilities.JoinByComma(getNonDatabaseFields()); }
        set {
          m_nonDatabaseFields = Welvoro.Comm.Utils.StringUtilities.SplitByComma(value); }}

      /// <summary>
      /// The getter never returns null: on first read it assigns an empty string through the
      /// setter, which generates and registers a new random GUID for an object that has none yet.
      /// </summary>
      [System.ComponentModel.Category("Id Info")]
      [System.ComponentModel.Description("")]
      [StateProperty(FieldTypes.GUID)]
      public virtual string GUID {
        get {
          if (m_guid == null) {
            GUID = ""; }
          return m_guid; }
        set {
          // Normalisation: "  ABC-1 " becomes "abc-1"; null, empty or whitespace-only input counts
          // as empty.
          bool isEmpty = string.IsNullOrEmpty(value) || value.Trim().Length == 0;
          string newGuid = (isEmpty) ? string.Empty : value.Trim().ToLower();
          bool hadGuid = (!string.IsNullOrEmpty(m_guid));
          bool hasNewGuid = (!string.IsNullOrEmpty(newGuid));
          bool newGuidTaken = hasNewGuid && HasGuid(newGuid);
          // Re-assigning the current GUID changes nothing here, but execution still falls through
          // to the cache check below, which re-registers a missing entry.
          if (hasNewGuid & hadGuid && (newGuid == m_guid)) {
            // No change needed
          } else if ((isEmpty || newGuidTaken && hasNewGuid)) {
            // Existing GUID without AutoOverwrite: the identity is kept and the requested (empty
            // or taken) value is recorded as LooselyBasedOnReferenceId instead.
            if (hadGuid && (!m_autoOverwrite)) {
              m_looselyBasedOnReferenceId = newGuid;
              return; }
            // No GUID yet, or AutoOverwrite set: a fresh GUID is generated; AssignNewGuid
            // re-enters this setter, which does the registration, so this call returns right away.
            if ((!hadGuid) || m_autoOverwrite) {
              AssignNewGuid();
              return; }
          } else {
            // A free, non-empty value is adopted; any cache entry under the previous GUID is not
            // touched here.
            m_guid = newGuid; }
          // Registration step: the GUID is added only if no live object holds it. A key whose weak
          // target has died makes this object switch to a newly generated GUID instead of reusing
          // the key.
          if (!HasGuid(m_guid)) {
            if (m_guidCache.ContainsKey(m_guid)) {
              AssignNewGuid();
              return; }
            m_guidCache.Add(m_guid, WeakGuidComm.Create(this)); }
          // Library comms also go into the library list, at most once each, so GetComm can search
          // their tables.
          if (this is ILibraryComm) {
            if (!m_libraryCache.Contains((ILibraryComm)this)) {
              m_libraryCache.Add((ILibraryComm)this); }}}}

      /// <summary>
      /// Derived from Parent on each read; empty when there is no parent or the parent is not a
      /// guid comm.
      /// </summary>
      [StateProperty(FieldTypes.String50, StateTypes.InternalProcessing)]
      [System.ComponentModel.Browsable(false)]        
      public virtual string ParentGUID {
        get {
          ICommBase parent = Parent;
          if (parent != null && parent is IGuidComm) {
            return ((IGuidComm)parent).GUID; }
          return string.Empty; }}

      [System.ComponentModel.Browsable(false)]        
      public virtual AtomLists.VersionComm ReferenceVersion {
        get {
          if (m_referenceVersion == null) {
            m_referenceVersion = new VersionComm();
            m_referenceVersion.Major.Value = 1;
            m_referenceVersion.Minor.Value = 0;
            m_referenceVersion.SubMinor.Value = 0;
            m_referenceVersion.Build.Value = 0;
            m_referenceVersion.Name = "ReferenceVersion"; }
          return m_referenceVersion; }}

      [StateProperty(FieldTypes.Boolean)]
      public virtual bool Locked {
        get {
          return m_locked; }
        set {
          m_locked = value; }}

      /// Accessor.
      [StateProperty(FieldTypes.String500, StateTypes.InternalProcessing)]
      [System.ComponentModel.Browsable(false)]        
      public virtual string Scratch {
        get {
          return m_scratch; }
        // Every assignment raises a "Scratch Changed" container notification that carries the
        // stored value.
        set {
          m_scratch = value;
          if (value == null) {
            m_scratch = Scratch; }
          NotifyContainerChange("Scratch Changed", m_scratch); }}

      /// Gets the container folder for uses as an external file system
      /// container.
      [StateProperty(FieldTypes.String255, StateTypes.InternalProcessing)]
      [System.ComponentModel.Browsable(false)]         
      public virtual string ContainerFolder {
        // Recomputed from the GUID on each read through GetGuidPath.
        get {
          return GetGuidPath(); }}
          
      [StateProperty(FieldTypes.String50)]
      public virtual string TableName {
        get {
          // An empty table name falls back to the comm's Type and is cached, so later reads return
          // that value even if Type changes.
          if (string.IsNullOrEmpty(m_tableName)) {
            m_tableName = Type; }
          return m_tableName; }
        set {
          m_tableName = value; }}

      [System.ComponentModel.Category("Container")]
      [System.ComponentModel.Description("Number of children.")]
      public override sealed int Count {
        get {
          return base.Count; }}

      public override sealed ICommBase this[ int index ] {
        get {
          return base[ index ];
        }
        set {
          // Writes to a locked or reference comm are dropped without an exception.
          if (! this.Locked && ! this.IsReference)
            base[ index ] = value;
        }
      }

      /// <summary>
      /// The name-keyed indexer applies the same silent lock and reference guard as the positional
      /// one.
      /// </summary>
      public override sealed ICommBase this[string index] {
        get {
          return base[ index ]; }
        set {
          if (!Locked && !IsReference)
            base[ index ] = value;}}
  #endregion

  #region construction

      /// <summary>
      /// Runs once, before the type is first used, so the shared cache, library list and sync
      /// object exist before any instance sets a GUID.
      /// </summary>
      static GuidComm() {
        m_guidCache = null;
        m_libraryCache = null;
        m_syncRoot = new object();
        if (m_guidCache == null) {
          m_guidCache = new Dictionary< string, WeakGuidComm >();
          m_libraryCache = new List< ILibraryComm >(); }}
  
      /// Constructor
      public GuidComm() {
        // Instance set-up: the version handler is attached, the overridden lists start empty, and
        // ContainerNotStoredInDB is set to true, which routes guid children through the
        // self-stored branch of getAllSubFieldsAndType.
        m_verify = new Dictionary<string, IAtomComm>();
        m_locked = false;
        m_isReference = false;
        PropertyChange += new PropertyChangeHandler(GuidComm_PropertyChange);
        m_overridden = new List<string>();
        m_overriddenValues = new List<string>();
        m_nonDatabaseFields = new List<string>();
        m_acceptAllPropertyChanges = false;
        m_creationDate = m_modificationDate = System.DateTime.Now;
        m_overriddenRevision = new List<int>();
        ContainerNotStoredInDB = true;
        // The "Common" and "Admin" groups must already exist from base construction because they
        // are extended; "IDs" is replaced outright.
        m_propertiesInGroup[ "Common" ].AddRange( new string[] {
          "SmallIconResource", "NonDatabaseFields", "CanAddToLibrary",
          "SnapshotReferenceId", "Tag" } );
        m_propertiesInGroup[ "IDs" ] = new List<string>( new string[] {
          "GUID", "ParentGUID", "EditingId", "ReferenceId", "LooselyBasedOnReferenceId" } );
        m_propertiesInGroup[ "Admin" ].AddRange( new string[] {
          "AcceptAllPropertyChanges", "OverriddenProperties", 
          "CacheFields", "OverriddenOriginalRevisions", "OverriddenOriginalValues",
          "Locked", "TableName" } );
      }

      /// <summary>
      /// Builds through the default constructor, then applies each dictionary entry through
      /// SetProperty.
      /// </summary>
      public GuidComm ( Dictionary < string, object > properties ) : this ()
      {
        // Only a true bool value counts. The editing flags go straight into their fields before
        // the loop, so they are already in effect while the other entries are applied in
        // dictionary order.
        if ( properties.ContainsKey("IsEditing") && properties["IsEditing"] is bool && (bool)properties["IsEditing"] )
        {
          this.m_isEditing = true;
        }
        if ( properties.ContainsKey("IsEditingReference") && properties["IsEditingReference"] is bool && (bool)properties["IsEditingReference"] )
        {
          this.m_isEditingReference = true;
        }
        foreach ( string key in properties.Keys )
          this.SetProperty( key, properties[ key ] );
      }

      /// Sets the modification date to the current time.
      ///
      public virtual void UpdateModificationDate() {
        m_modificationDate = DateTime.Now; }

      /// Informs whether the guid is cached and its object is still alive.
      ///
      public static bool HasGuid( string guid ) {
        // True only if the key exists and its weak target is still alive. A null guid would make
        // Dictionary.ContainsKey throw, so callers pass non-null values, as GetComm's guard and
        // the GUID setter do.
        return m_guidCache.ContainsKey( guid ) && m_guidCache[ guid ].IsAlive; }

      /// <summary>
      /// Returns default(T), which is null for reference types, when the GUID does not resolve or
      /// the object is not a T.
      /// </summary>
      public static T GetGuid < T > ( string guid, ICommContext context ) where T : IGuidComm {
        IGuidComm guidComm = GetComm ( guid, context );
        if (guidComm != null && guidComm is T) {
          return (T)guidComm; }
        return default(T); }

      /// <summary>
      /// Resolution order: live cached objects first, then each library's ILibraryTableComm
      /// children, with the first non-null hit returned.
      /// </summary>
      public static IGuidComm GetComm ( string guid, ICommContext context ) {
        if (string.IsNullOrEmpty(guid)) {
            return null; }
        // Lower-cases the lookup key to match the setter's normalisation, but does not trim, so
        // padded input misses the cache.
        guid = guid.ToLower();
        if (HasGuid(guid)) {
          return m_guidCache[guid].Target; }
        // Libraries are asked table by table, using each table's Name, until one returns the comm;
        // null means no live object and no library table has it.
        foreach ( ILibraryComm library in m_libraryCache ) {
          foreach ( ILibraryTableComm table in library.GetCommChildren<ILibraryTableComm>(false)) {
            IGuidComm guidComm = library.GetCommFromGuid(table.Name, guid, context);
            if (guidComm != null) {
              return guidComm; }}}
        return null; }

      /// Call this function to explicitly (and deliberately) assign a new guid inside a
      /// container. This will overwrite an existing guid.
      [LaunchableMethod("Id Info")]
      public virtual void AssignNewGuid(){ GUID = System.Guid.NewGuid().ToString(); }

  #endregion
  #region public

      /// <summary>
      /// Parses the serialised state into an in-memory StateBuilder, turns it into a state map and
      /// hands that to the map-based overload; a temporary directory from the current application
      /// is needed for parsing.
      /// </summary>
      [LaunchableMethod("GUID")]
      public override void ConvertState( string state, IReporter reporter, ICommContext context ) {
        StateBuilder builder = new StateBuilder();
        builder.InitiateStateAsStringInMemory( context );
        builder.SetCurrentStateFromString( ref state, context.CurrentApplication.GetTemporaryDirectory(context), context );
        ConvertState( getStateMap( builder, reporter, context ), reporter, context );  
      }
      
      [LaunchableMethod("GUID")]
      public virtual object GetFieldValueFromProper( string properField ) {
        return GetPropertyOrAtomValue( properField ); }

      /// <summary>
      /// m_verify is cleared first so it holds only the atoms found by this collection; base fields
      /// come first, then the recursive sub-fields from the root path "".
      /// </summary>
      [LaunchableMethod("GUID")]
      public override List<FieldInfoPacket> GetAllFieldsAndType() {
        m_verify.Clear();
        List<FieldInfoPacket> fields = base.GetAllFieldsAndType();
        fields.AddRange( getAllSubFieldsAndType( "", this ) );
        return fields; }

      /// Removes a child when removal is allowed and drops its child version
      /// entry if it is a guid object.
      public override void Remove( ICommBase item ) {
        // Guarded by CanRemoveChild, so removal is silently skipped on locked or reference comms;
        // guid children also lose their m_childVersions entry, which is keyed by name.
        if ( this.CanRemoveChild( item.Name ) ) {
          base.Remove( item );
          if (item is IGuidComm) {
            m_childVersions.Remove(item.Name);
          }
        }
      }

      /// Calls Parent.Remove( this )
      [LaunchableMethod("Base")]
      public override void RemoveFromParent() {
        // Does nothing for a comm without a parent.
        if (Parent != null) {
          base.RemoveFromParent(); }
      }
  #endregion
  #region protected

      /// Removes the references to this object in the cache to prevent memory leaks.
      ///
      private void removeGuidFromCache() {
        // Reads GUID through its getter, so on an object that never had one this first generates
        // and registers a GUID and then removes it again.
        m_guidCache.Remove(GUID); }
      
      /// Releases resources used internally by the object.
      ///
      protected override void closeOut(ICommContext context) {
        // The base clean-up runs first; afterwards GetComm can no longer find this object through
        // the cache, only through library tables.
        base.closeOut(context);
        removeGuidFromCache();
      }
      
      /// Access a list containing all subfields for this container.
      /// 
      protected override List<FieldInfoPacket> getAllSubFieldsAndType(string path, IContainerComm container) {
        return getAllSubFieldsAndType( path, string.Empty, container ); }

      /// Collects the database fields of the container's children, recursing
      /// into sub containers and skipping the excluded field paths.
      ///
      /// This is a recursive routine.
      protected virtual List<FieldInfoPacket> getAllSubFieldsAndType( string path, string group, IContainerComm container, List<string> exclusions ) {
  
        // Non-empty paths get a trailing dot so child names can be appended directly, e.g. "Body"
        // plus "Width" gives "Body.Width".
        if ( !string.IsNullOrEmpty( path ) ) {
          path += "."; }
  
        List< FieldInfoPacket > retVal = new List< FieldInfoPacket >();

        // Each child falls into the first matching case: database atom, self-stored guid child
        // (inlined only when CanAddToLibrary is false, through the three-argument overload, so the
        // exclusions are not passed down), DB-stored container, or other container.
        for ( int index = 0; index < container.Count; index++ ) {
          
          ICommBase child = container[ index ];
          // Exclusions are matched against the full dotted path, so excluding "Width" does not
          // exclude "Body.Width".
          if ( child is IAtomComm && ((IAtomComm)child).IsDatabaseField && ( ! exclusions.Contains( path + ((IAtomComm)child).FieldName ) ) ) {
            
            IAtomComm atom = (IAtomComm)child;
            
            // Only DoubleComm atoms carry a unit, passed as the quantity slot; other atoms get an
            // empty string.
            string subInfo = ( atom is DoubleComm ) ? ((DoubleComm)atom).Quantity : string.Empty;
            // The proper field name swaps dots for underscores: path "Body." and field "Width"
            // give proper name "Body_Width"; the packet is marked as an atom with version 0.
            retVal.Add( new FieldInfoPacket( path + atom.FieldName,
                            atom.GetProperFieldName( path.Replace( ".", "_" ) + atom.FieldName ), atom.FieldType,
                            atom.RawValue, atom.ValueAsString(), subInfo, true, 0 ) );

            // For duplicate paths the first atom found is kept in m_verify, although every
            // matching atom still adds a packet.
            if ( ! m_verify.ContainsKey( path + atom.FieldName ) ) {
              m_verify.Add(path + atom.FieldName, atom);
            }
          }
          else if (child is IGuidComm && ((ContainerComm)child).ContainerNotStoredInDB) {
            // this container has its own storage table. we'll skip
            if (!((IGuidComm)child).CanAddToLibrary)
              retVal.AddRange( getAllSubFieldsAndType( path + child.Name, group, (IContainerComm)child ) );
          }
          else if (child is IContainerComm && !((ContainerComm)child).ContainerNotStoredInDB) {
            // Container stored in the parent's table: a DatabaseOnlyFields list, automatic child
            // creation or plain recursion decides which of its fields are pulled in.
            IContainerComm childContainer = (IContainerComm)child;
            string childPath = path + childContainer.Name + ".";
            // With a DatabaseOnlyFields list, the child's own field list is filtered: listed names
            // and any dotted (nested) names are kept and re-based under the child's path.
            if (!string.IsNullOrEmpty(childContainer.DatabaseOnlyFields)) {
              List<string> fields = Welvoro.Comm.Utils.StringUtilities.SplitByComma(childContainer.DatabaseOnlyFields.Replace(" ",""));
              List<string> fieldPaths = new List<string>();
              foreach (FieldInfoPacket packet in childContainer.GetAllFieldsAndType()) {
                if (fields.Contains(packet.FieldName) || packet.FieldName.Contains(".")) {
                  retVal.Add(new FieldInfoPacket(childPath + packet.FieldName,
                    childContainer.GetProperFieldName(childPath + packet.FieldName),
                    packet.FieldType,
                    packet.Value,
                    packet.ValueAsString,
                    packet.Quantity,
                    packet.IsAtom,
                    packet.Version));
                  fieldPaths.Add(childPath + packet.FieldName);
                }
              }
            } else if (childContainer.CanCreateChildAutomatically) {
              // Auto-created children are addressed by position: a child at index 0 of "Items"
              // yields path "Items.0", and its atom "Width" becomes "Items.0.Width".
              for (int i = 0; i < childContainer.Count; i++) {
                string newPath = childPath;
                ICommBase instanceChild = childContainer[i];
                newPath += string.Format("{0}", i);
                // Atom lists and non-container items of an auto-created collection add no fields
                // here.
                if (!(instanceChild is IAtomList)) {
                  if (instanceChild is IContainerComm)
                    retVal.AddRange(getAllSubFieldsAndType(newPath, group, (IContainerComm)instanceChild, exclusions)); 
                }
              }
            } else {
              // Ordinary DB-stored containers are flattened recursively, with the exclusions
              // passed on.
              retVal.AddRange(getAllSubFieldsAndType(path + child.Name, group, (IContainerComm)child, exclusions)); 
            }
          }
          else if ( child is IContainerComm && ((ContainerComm)child).ContainerNotStoredInDB ) {
            IContainerComm childContainer = (IContainerComm)child;
            string childPath = path + childContainer.Name + ".";
            if ( ! string.IsNullOrEmpty( childContainer.DatabaseOnlyFields ) ) {
              // if the database-only fields are set, we need to retrieve those sub fields
              List< string > fields = Welvoro.Comm.Utils.StringUtilities.SplitByComma( childContainer.DatabaseOnlyFields.Replace( " ", "" ) );
              List< string > fieldPaths = new List< string >();
              foreach ( FieldInfoPacket packet in childContainer.GetAllFieldsAndType() ) {
                if ( fields.Contains( packet.FieldName.Replace( " ", "" ) ) || packet.FieldName.Contains( "." ) ) {
                  retVal.Add( new FieldInfoPacket( childPath + packet.FieldName,
                    childContainer.GetProperFieldName( childPath + packet.FieldName ),
                    packet.FieldType,
                    packet.Value,
                    packet.ValueAsString,
                    packet.Quantity,
                    packet.IsAtom,
                    packet.Version ) );
                  fieldPaths.Add( childPath + packet.FieldName );
                }
              }
            } else {
              // Without a DatabaseOnlyFields list the whole container is flattened recursively.
              retVal.AddRange( getAllSubFieldsAndType( path + child.Name, group, (IContainerComm)child, exclusions ) ); 
            }
          } 
        } // end for container, look at children 
        // Fields are returned in child order, depth-first.
        return retVal; }


      /// Access a list containing all subfields for this container. It will
      /// recurse if the child is a container.
      /// 
      protected override List<FieldInfoPacket> getAllSubFieldsAndType(string path, string group, IContainerComm container) {
          // Entry point for callers without exclusions: an empty list means no path is skipped.
          return getAllSubFieldsAndType( path, group, container, new List<string>() ); }


  #endregion

  #region public

      /// Compares this version with the given target. Returned is the 
      /// value 1,-1 if this version is higher or lower, 0 if they are 
      /// identical. If the two versions are not comparable, -99 is returned.
      [LaunchableMethod("Concurrency")]
      public virtual int CompareWith(IGuidComm other, bool useReferenceVersion, VersionComparison compType, IReporter reporter, ICommContext context) {
        // Reference mode compares this comm's ReferenceVersion against the other's Version;
        // otherwise the inherited comparison is used unchanged.
        if (useReferenceVersion && ReferenceVersion == null) {
          return -1; }
        
        var thisVersion = useReferenceVersion ? ReferenceVersion : Version;
        if (!useReferenceVersion) {
          return CompareWith(other, compType, reporter, context); }
        // With the reference version, the object's own ReferenceVersion is compared with the
        // other object's version.
        if (!(other is VersionedComm)) {
          return -99; }
        // A target that is not a VersionedComm returns -99 in reference mode. Callers testing ">
        // 0" treat that like an outdated reference.
        return thisVersion.CompareWith(((VersionedComm)other).Version, compType);
      }

      /// This function returns a name that reflects the path on the file system
      /// where the guid should be stored in directory form, relative to this 
      /// application's document/version directory. For example,
      /// 007988adac9645b2b10f0b1450e468f0 will return
      /// 0/079/88adac/9645b2/b10f0b/1450e468f0/
      /// 
      public virtual string GetGuidPath() {
        string stripped = GUID.Replace("-", "");
        // The segment lengths add up to 32, the length of a GUID without dashes; a shorter
        // stripped value makes Substring throw. The platform's separator is used, and each segment
        // is followed by one, including the last.
        int[] divisions = new int[] { 1, 3, 6, 6, 6, 10 };
        int index = 0;
        string path = string.Empty;
        foreach (int subLen in divisions) {
            path += stripped.Substring(index, subLen) + System.IO.Path.DirectorySeparatorChar;
            index += subLen; }
        return path; }
        
      /// Returns the field names in the version object.
      /// 
      public virtual List<string> GetFieldNames() {
        // Delegates to GetNames from the base container.
        return GetNames(); }

      public virtual bool IsEditingDuplicate( ICommContext context ) {
        // True only when EditingId holds a value, i.e. this is an editing copy.
        if (!string.IsNullOrEmpty(EditingId)) {
          return true; }
        return false;
      }

      protected override void setState( StateBuilder builder, IReporter reporter, ICommContext context ) {
        base.setState( builder, reporter, context );
        Dictionary< string, object > entries = builder.GetStateAsDictionary( context );
        // After the base has applied state, raw values are copied onto direct atom children whose
        // names match state keys, but only when the comm is writable and the state has no "Comms"
        // entry.
        if (!Locked && !IsReference && entries != null && (!entries.ContainsKey("Comms"))) {
          foreach ( ICommBase child in this) {
            if ( child is IAtomComm && entries.ContainsKey( child.Name ) ) {
              ((IAtomComm)child).RawValue = entries[child.Name]; }}}}

      protected virtual IGuidComm getReferencedComm (ICommContext context) {
        IGuidComm comm = null;
        // ReferenceId is tried first and SnapshotReferenceId only if that yields nothing; null
        // means neither resolves.
        if (!string.IsNullOrEmpty(m_referenceId)) {
          comm = GetComm (m_referenceId, context); }
        if (comm == null && !string.IsNullOrEmpty (m_snapshotReferenceId)) {
          comm = GetComm (m_snapshotReferenceId, context); }
        return comm; }

      protected virtual IGuidComm getEditingComm (ICommContext context) {
        // Null when EditingId is empty or no longer resolves.
        IGuidComm comm = null;
        if (!string.IsNullOrEmpty(m_guidEditing)) {
          comm = GetComm (m_guidEditing, context); }
        return comm; }
          
      public virtual List<IGuidComm> ResolveReferences(ICommContext context) {
        List<IGuidComm> retVal = new List<IGuidComm>();
        // Follows the reference chain, each step through GetReferenceComm, so the list runs from
        // the direct reference to the furthest one that resolves; empty if there is no reference.
        for (IGuidComm reference = getReferencedComm(context); reference != null; reference = reference.GetReferenceComm(context)) {
          retVal.Add(reference); }
        return retVal; }

      public override void DuplicateStatusInformer( ICommBase orig, ICommBase copy, 
        DuplicationTypes dupType, DuplicationStatus status, Dictionary< string, object > info,
        ICommContext context ) {
        // Only pairs where both objects are guid comms get flag handling.
        if (!(orig is IGuidComm) || !(copy is IGuidComm)) {
          return; }
        IGuidComm origGuid = (IGuidComm)orig;        
        IGuidComm copyGuid = (IGuidComm)copy;
        
        // Only BeforeApplyingState and AfterApplyingState do any work; the other phases return at
        // once.
        switch (status) {
          default:
            return;
          case DuplicationStatus.BeforeApplyingState:
            switch (dupType) {
              default:
                return;
              case DuplicationTypes.ForEditing:
                ((IGuidComm)orig).IsEditing = false;
                ((IGuidComm)copy).IsEditing = true;
                // The copy records the original's GUID, which is what IsEditingDuplicate and
                // getEditingComm later use.
                copyGuid.EditingId = origGuid.GUID;
                // Reading GUID makes the copy generate and register its own GUID before the
                // original's state is applied.
                string toss = copyGuid.GUID;
                return;
              case DuplicationTypes.ForReference:
                ((IGuidComm)copy).IsReference = true; /* I'm a reference */ 
                return;
              case DuplicationTypes.ForInheriting:
                ((IGuidComm)copy).IsInheriting = true; /* I'm inheriting */
                return;
              case DuplicationTypes.RestoreFromEditing:
                ((IGuidComm)orig).IsEditing = false;
                return;}
          case DuplicationStatus.AfterApplyingState:
            // Applying the original's state can carry its IsEditing, IsReference and IsInheriting
            // values onto the copy, so the flags are set again after it.
            break;
          case DuplicationStatus.AfterInstantiation:
            return;
          case DuplicationStatus.BeforeRecursingChildren:
            return;
          case DuplicationStatus.AfterRecursingChildren:
            return;
        }

        // ForUse and other unlisted types fall to default, so plain duplicates get no flag
        // changes.
        switch ( dupType )
        {
          default:
            return;
          case DuplicationTypes.ForEditing:
            ((IGuidComm)orig).IsEditing = false;
            ((IGuidComm)copy).IsEditing = true;
            return;
          case DuplicationTypes.ForReference:
            ((IGuidComm)copy).IsReference = true; /* I'm a reference */ 
            return;
          case DuplicationTypes.ForInheriting:
            ((IGuidComm)copy).IsInheriting = true; /* I'm inheriting */
            return;
          case DuplicationTypes.RestoreFromEditing:
            ((IGuidComm)orig).IsEditing = false;
            return;
          case DuplicationTypes.RestoreFromReference:
            return;
        }
      }
      
      /// Calls DuplicateDirect( parent, DuplicationTypes.ForEditing )
      [LaunchableMethod("GUID")]
      public virtual IGuidComm DuplicateForEditing( IContainerComm parent, IContainerComm infoRec,
              IReporter reporter, ICommContext context ) { 
        // Option dictionary handed to DuplicateDirect; ForEditing is the type
        // DuplicateStatusInformer matches to set the editing flags and EditingId.
        Dictionary< string, object > objDic = new Dictionary<string, object>();
        objDic[ "DuplicateForEditing" ] = true;
        objDic[ "Reporter" ] = reporter;
        objDic[ "InfoRecorder" ] = infoRec;
        objDic[ "DuplicateAsReference" ] = false;
        objDic[ "DuplicateAsInherited" ] = false;
        return (IGuidComm)DuplicateDirect ( parent, infoRec, DuplicationTypes.ForEditing, 
          objDic, context); }

      /// Calls DuplicateDirect( parent, DuplicationTypes.ForUse )
      [LaunchableMethod("GUID")]
      public override ICommBase Duplicate(string name, IContainerComm parent, IContainerComm infoRec, ICommContext context) {
        // Uses DuplicationTypes.ForUse, which DuplicateStatusInformer leaves alone, so the copy's
        // flags come only from the copied state.
        Dictionary< string, object > objDic = new Dictionary<string, object>();
        objDic[ "DuplicateForEditing" ] = false;
        objDic[ "InfoRecorder" ] = infoRec;
        objDic[ "DuplicateAsReference" ] = false;
        objDic[ "DuplicateAsInherited" ] = false;
        return DuplicateDirect ( parent, infoRec, DuplicationTypes.ForUse, 
          objDic, context); }

      /// Calls DuplicateDirect( parent, DuplicationTypes.ForReference )
      [LaunchableMethod("GUID")]
      public virtual IGuidComm DuplicateAsReference (string name, IContainerComm parent, IContainerComm infoRec, bool makeChildrenReferences, IReporter reporter, ICommContext context) { 
        // ForReference makes the copy IsReference, which also locks it; MakeChildrenReferences is
        // passed for handling of the children.
        Dictionary< string, object > objDic = new Dictionary<string, object>();
        objDic[ "MakeChildrenReferences" ] = makeChildrenReferences;
        objDic[ "DuplicateAsReference" ] = true;
        objDic[ "DuplicateForEditing" ] = false;
        objDic[ "DuplicateAsInherited" ] = false;
        objDic[ "Reporter" ] = reporter;
        objDic[ "InfoRecorder" ] = infoRec;
        return (IGuidComm)DuplicateDirect ( parent, infoRec, DuplicationTypes.ForReference, 
          objDic, context); }

      /// Calls DuplicateDirect( parent, DuplicationTypes.ForInheriting )
      [LaunchableMethod("Duplicate")]
      public virtual IGuidComm DuplicateAsInherited( string name, IContainerComm parent, 
              IContainerComm infoRec, bool makeChildrenReferences, IReporter reporter, 
              ICommContext context ) { 
        // ForInheriting marks the copy as inheriting, so it accepts only overridden properties
        // once any are registered.
        Dictionary< string, object > objDic = new Dictionary<string, object>();
        objDic[ "MakeChildrenReferences" ] = makeChildrenReferences;
        objDic[ "DuplicateAsInherited" ] = true;
        objDic[ "InfoRecorder" ] = infoRec;
        objDic[ "DuplicateForEditing" ] = false;
        objDic[ "Reporter" ] = reporter;
        objDic[ "DuplicateForEditing" ] = false;
        return (IGuidComm)DuplicateDirect ( parent, infoRec, DuplicationTypes.ForInheriting, 
          objDic, context); }


      protected virtual Dictionary<string, object> prepareForDuplicationV1( Dictionary<string, object> stateMap, ICommContext context ) {
        // Recursive deep copy of a state map that sets Locked and IsReference to false at every
        // level, so the duplicate is built writable.
        Dictionary<string, object> retVal = new Dictionary<string, object>();
        List<string> keys = new List<string>();
        foreach (string key in stateMap.Keys) {
          keys.Add(key); }
        foreach (string key in keys) {
          if ((key == "Locked" || key == "IsReference")) {
            retVal[key] = false; }
          else if (stateMap[key] is List<object>) {
            List<object> newList = new List<object>();
            // List values must contain only string-keyed dictionaries; any other element makes the
            // foreach cast throw.
            foreach (Dictionary<string, object> child in (List<object>)stateMap[key]) {
              newList.Add(prepareForDuplicationV1(child, context)); }
            retVal[key] = newList; }
          else if (stateMap[key] is Dictionary<string, object>) {
            retVal[key] = prepareForDuplicationV1((Dictionary<string, object>)stateMap[key], context); }
          else {
            retVal[key] = stateMap[key]; }}
        return retVal; }
      [LaunchableMethod("GUID")]
      public virtual IGuidComm DuplicateAsInheritedV1( string name, bool makeChildrenReferences, IReporter reporter, ICommContext context ) {
        // Captures this comm's full state into a dictionary-backed builder before any duplicate
        // exists.
        StateBuilder builder = new StateBuilder();
        builder.InitiateStateAsDictionary(new Dictionary<string, object>(), context);
        string scratch = string.Empty;
        builder.SetCurrentStateFromString( ref scratch, context.CurrentApplication.GetTemporaryDirectory(context), context );
        getState(builder, reporter, context);
        Dictionary<string, object> stateMap = prepareForDuplicationV1(builder.GetStateAsDictionary(context), context);
        
        builder.Retire(context);
        // A fresh instance of the same concrete type is created by full type name, and it brings
        // its own GUID.
        IGuidComm dup = (IGuidComm)Welvoro.Comm.Base.CommFactory.GetComm(this.FullType);
        try {
          // The duplicate's own GUID is read before the copied state is applied, so it can be put
          // back afterwards.
          string guid = dup.GUID;
          dup.Name = this.Name;
          StateBuilder dupbuilder = new StateBuilder();
          dup.SetStateMap(dupbuilder, stateMap, reporter, context);
          // Restores the duplicate's own identity after state application, then ties it to this
          // comm as an inheriting, non-reference copy whose ReferenceId is this GUID.
          dup.GUID = guid;
          dup.Name = name;
          dup.ReferenceId = this.GUID;
          dup.IsReference = false;
          dup.IsInheriting = true;
          dupbuilder.Retire(context);
        } catch (Exception exc) { }
        return dup;
      }

      [LaunchableMethod("GUID")]
      public virtual void MakeChildGuidsAsReferences() {
        // Starts the conversion at this comm.
        makeChildGuidsAsReferences(this); }

      protected virtual void makeChildGuidsAsReferences( IGuidComm guid ) {
        // Only guid children that cannot go into a library and already name a ReferenceId become
        // references, which also locks them.
        foreach ( IGuidComm child in guid.GetCommChildren<IGuidComm>(true) )
          if ( ! child.CanAddToLibrary && ! string.IsNullOrEmpty( child.ReferenceId ) )
            child.IsReference = true; }

      // Generates C# code that recreates this object: a declaration when
      // createNew is set, a SetPropertyOrAtomValue call for each field with a
      // value, and the code of each guid child, added to this object.
      [LaunchableMethod("GenerateCode")]
      public virtual string GetCode(string language, bool createNew, string linePrefix, bool recurse) {
        // Variable names drop spaces from the comm name: "Main Panel" becomes "objMainPanel".
        // Children use the same rule, so the Add lines match their declarations.
        string myName = "obj" + Name.Replace(" ", "");
        StringBuilder sb = new StringBuilder();
        List<FieldInfoPacket> fields = GetAllFieldsAndType();
        if (createNew)
        {
          // Only "C#", in any letter case, produces output; for other languages the result is an
          // empty string.
          if ( language.ToUpper() == "C#" )
            sb.AppendFormat( "{0}{1} {2} = new {1}();\n", linePrefix, this.FullType, myName );
        }
        // Output set properties for all fields.
        foreach ( FieldInfoPacket field in fields )
        {
          if ( language.ToUpper() == "C#" )
          {
            // Null values are skipped, so unset fields produce no line.
            object value = this.GetPropertyOrAtomValue( field.FieldName, false );
            if ( value != null )
            {
              string valueAsString = value.ToString();
              // Values containing a newline or a double quote are emitted as Base64 of their UTF-8
              // bytes, and the generated call then passes the decoded byte array rather than a
              // string.
              if ( valueAsString.Contains("\n") || valueAsString.Contains("\"") )
              {
                valueAsString = Convert.ToBase64String(Encoding.UTF8.GetBytes(valueAsString));
                sb.AppendFormat( "{0}{1}.SetPropertyOrAtomValue(\"{2}\", System.Convert.FromBase64String(\"{3}\"));\n", linePrefix, myName, field.FieldName, valueAsString );
              }
              else
                sb.AppendFormat( "{0}{1}.SetPropertyOrAtomValue(\"{2}\", \"{3}\");\n", linePrefix, myName, field.FieldName, valueAsString );
              
            }
          }
        }
        // Only direct guid children are emitted, each through its own GetCode, followed by an Add
        // line when declarations are being generated.
        foreach ( IGuidComm child in GetCommChildren<IGuidComm>(false) ) {
          if ( language.ToUpper() == "C#" )
          {
            sb.Append(child.GetCode(language, createNew, linePrefix, recurse)); 
            if (createNew) {
              sb.AppendFormat( "{0}{1}.Add({2});\n", linePrefix, myName, "obj" + child.Name.Replace(" ", "") );
            }
          }
        }
        return sb.ToString();
      }

      public virtual bool HasUpdatesPending(ICommContext context) { 
        // Reports the flag raised by a ReferenceId change and cleared by UpdateReference.
        return m_pendingReferenceUpdate; }

      public IGuidComm GetReferenceComm(ICommContext context) { 
        // Public access to the ReferenceId-then-snapshot resolution.
        return getReferencedComm(context); }

      public virtual void UpdateReference(ICommContext context) {
        // Convenience overload without parent or info recorder.
        UpdateReference(null, null, context); }
        
      public virtual void UpdateReference(IGuidComm parent, IContainerComm infoRec, ICommContext context) {
        // With no ReferenceId this returns before the pending flag is cleared, so a pending flag
        // stays set.
        if (string.IsNullOrEmpty(ReferenceId)) {
          return; }
        
        // mark the initial state since this is an update from the reference.
        // hold onto these important properties
        m_pendingReferenceUpdate = false;
        // The pending flag has just been cleared, so even an unresolvable reference counts as
        // handled.
        IGuidComm reference = getReferencedComm(context);
        if (reference == null) {
          return; }

        // Determine if this is an updating call at all.
        if ( CompareWith(reference, true, VersionComparison.All, context.CurrentReporter, context) > 0 ) {
          // A ReferenceVersion higher than the reference's Version means this comm is ahead and
          // nothing is merged.
          return; }
          
        // Identity and state flags are saved so the merge cannot overwrite them; they are written
        // back at the end.
        Dictionary< string, object > store = new Dictionary<string, object>();
        store.Add("ReferenceId", this.GetPropertyOrAtomValue("ReferenceId"));
        store.Add("IsReference", this.GetPropertyOrAtomValue("IsReference"));
        store.Add("IsInheriting", this.GetPropertyOrAtomValue("IsInheriting"));
        store.Add("IsEditing", this.GetPropertyOrAtomValue("IsEditing"));
        store.Add("Name", Name);
        store.Add("OverriddenProperties", this.GetPropertyOrAtomValue("OverriddenProperties"));
        
        // Subclass-defined properties that must never come from the reference are preserved the
        // same way.
        foreach (string prop in getNotCopiableProperties()) {
          store[prop] = this.GetPropertyOrAtomValue(prop);
        }
        
        List<object> origValues = new List<object>();
        // Inheriting comms also keep their current values for every overridden property.
        if (IsInheriting) {
          
          foreach (string prop in StringUtilities.SplitByComma(OverriddenProperties)) {
            store[prop] = this.GetPropertyOrAtomValue(prop);
            origValues.Add(reference.GetPropertyOrAtomValue(prop)); }}
        
        // The name is taken from the reference here, but the stored Name is written back after the
        // merge.
        Name = reference.Name;

        Dictionary< string, object > info = new Dictionary<string, object>();
        info[ "UpdateForReference" ] = true;
        info[ "InfoRecorder" ] = infoRec;
        // The reference's content is merged into this comm, and children with no match in the
        // reference are removed.
        reference.MergeWith(this, this, MergeTypes.RemoveUnmatchedChildren, new List<string>(), new List<string>(), this, context);
        
        // Saved values are re-applied last, restoring identity, flags, name and overrides on top
        // of the merged content.
        foreach (string key in store.Keys) {
          this.SetPropertyOrAtomValue(key, store[key]); }
      }

      /// Registers the property as overridden and stores its value, so that it is
      /// distinguished from the properties that belong to the "parent" guid object
      /// in inheritance mode.
      [LaunchableMethod("Concurrency")]
      public virtual void AddOverriddenProperty(string name, string value, ICommContext context) {
        // If it already exists, do update. Otherwise create a new entry.
        int location = m_overridden.Count;
        // A new name gets the next index, the old count; an existing name is updated at its
        // current index.
        if (!m_overridden.Contains(name)) {
          m_overridden.Add(name); }
        else {
          location = m_overridden.IndexOf(name); }
        // Pads the value list with nulls up to the target index: names ["A","B"], values ["1"],
        // adding "C"="3" gives values ["1",null,"3"].
        while (m_overriddenValues.Count <= location) {
          m_overriddenValues.Add(null); }
        m_overriddenValues[location] = value;
      }

      /// <summary>
      /// Only names listed in m_versionedPropertyNames affect versioning; other changes pass
      /// through untouched.
      /// </summary>
      void GuidComm_PropertyChange(ICommBase comm, string name, object oldValue, object newValue) {
        if (m_versionedPropertyNames.Contains(name)) {
          if (!m_propertyVersions.ContainsKey(name)) {
              m_propertyVersions[name] = 0;
          }

          // Per-property counter, starting at 1 on the first change.
          m_propertyVersions[name]++;

          // Each versioned change raises the build number by one and refreshes the modification
          // date.
          Version.Build.Value++;
          UpdateModificationDate();
        }
      }

      [LaunchableMethod("Container")]
      public override bool CanAddObject(ICommBase itemComm) {
        // Adding also requires the base container's own check to pass.
        return !Locked && !IsReference && base.CanAddObject(itemComm); }

      [LaunchableMethod("Container")]
      public override bool CanRemoveChild(string name) {
        // The name is not inspected; only the lock and reference state decide.
        return !Locked && !IsReference; }

      [LaunchableMethod("Container")]
      public override bool CanRemoveChildAt(int index) {
        return !Locked && !IsReference; }

      [LaunchableMethod("Container")]
      public override bool CanRemoveObject(ICommBase itemComm) {
        return !Locked && !IsReference;}

      [LaunchableMethod("Container")]
      public override bool CanUpdateProperty(string propertyName) {
        // && binds tighter than ||: AcceptAllPropertyChanges alone allows everything; otherwise
        // the comm must be writable, and while inheriting with overrides only overridden names
        // pass, while an empty override list allows all.
        return m_acceptAllPropertyChanges || !Locked && !IsReference
          && (!IsInheriting || m_overridden.Count <= 0 || m_overridden.Contains(propertyName));  }

      /// <summary>
      /// All three overloads have empty bodies, so calls do nothing unless a subclass overrides
      /// them.
      /// </summary>
      public virtual void DebugOut(string value, 
              int level, ICommContext context) {}

      public virtual void DebugOut(string value, ICommContext context) {}

      public virtual void DebugOut(string value) {}

      [LaunchableMethod("File")]
      public override void LoadCommAsChild(string filename, bool skipTopNode, ICommContext context) {
        // On locked or reference comms the load is skipped without any signal to the caller.
        if (!Locked && !IsReference) { // Modifying/loading values not allowed on locked/reference comms.
          base.LoadCommAsChild(filename, skipTopNode, context); }}
      
      [LaunchableMethod("Concurrency")]
      public virtual string GetCacheKey(ICommContext context) {
        // Builds "field=value" pairs for cache fields that have a value, joined by "$": Width "10"
        // and Color "red" give "Width=10$Color=red"; no cache fields gives an empty string.
        if (m_cacheFields != null && m_cacheFields.Count > 0) {
          List<string> list = new List<string>();
          foreach (string field in m_cacheFields) {
            // The value is cast to string, so a cache field whose value is not a string throws.
            string fieldVal = (string)GetPropertyOrAtomValue(field, true);
            if (!string.IsNullOrEmpty(fieldVal)) {
              list.Add(field + "=" + fieldVal); }
          }
          return StringUtilities.JoinByString(list, "$"); }
        return string.Empty; }

      [LaunchableMethod("Concurrency")]
      public virtual string GetCacheKey(List<string> extraFields, ICommContext context) {
        // The extra fields come first, then the cache fields; duplicates are not removed, so a
        // field in both lists appears twice.
        List<string> list = new List<string>(extraFields);
        if (m_cacheFields != null) {
          list.AddRange(m_cacheFields); }
        if (list.Count > 0) {
          List<string> actualList = new List<string>();
          foreach (string field in list) {
            string fieldVal = (string)GetPropertyOrAtomValue(field, true);
            if (!string.IsNullOrEmpty(fieldVal)) {
              actualList.Add(field + "=" + fieldVal); }
          }
          return StringUtilities.JoinByString(actualList, "$"); }
        return string.Empty; }

      [LaunchableMethod("Concurrency")]
      public virtual List<CBPair<string, string>> GetCachePivot(ICommContext context) {
        List<CBPair<string, string>> retVal = new List<CBPair<string,string>>();
        if (m_cacheFields != null && m_cacheFields.Count > 0) {
          foreach (string field in m_cacheFields) {
            // Unlike the cache key, the pivot keeps fields whose values are null or empty.
            retVal.Add(new CBPair<string, string>(field, (string)GetPropertyOrAtomValue(field, true))); }
        }
        return retVal; }
      
      protected virtual List<string> getNonDatabaseFields() {
        // Default names left out of database storage; NonDatabaseFields reports these while no
        // explicit list is set.
        return new List<string>(new string[] { "NonDatabaseFields", "OverriddenProperties", "OverriddenOriginalValues", "PropertyVersions", "VersionedPropertyNames" }); }
  #endregion

      System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator()
      {
        // Non-generic enumeration walks m_dataList directly, in list order.
        return m_dataList.GetEnumerator();
      }

  
  }
}
