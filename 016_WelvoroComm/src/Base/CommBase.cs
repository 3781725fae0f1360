/*
 * Base class for every comm object in a parent/child tree. It provides naming within a parent
 * container, reflection-driven property access, state serialization, duplication, merging and
 * per-group event chains. Each constructor fills static per-type caches from StateProperty
 * attributes. GetNames and GetLocalFieldsAndType read those caches, and they in turn drive state
 * writing (getState, then getCommState), copying and merging. State goes out as
 * Item/Local/Children nodes through a StateBuilder. It comes back in through getStateMap/readState
 * as a nested dictionary, which setStateMap applies property by property through setPropertyValue.
 * The static caches and the identity registry are shared by all subclasses and are written under
 * m_lock.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Utils;
using UNSContextSpace = Welvoro.Comm.Context;

namespace Welvoro.Comm.Base {
  /// <summary>
  /// Abstract root of the comm hierarchy; subclasses inherit the Name, Type and Description
  /// plumbing and override the lowercase protected hooks (getChildState, closeOut,
  /// getComparableProperties and so on) to extend it. DefaultProperty makes Name the default entry
  /// in System.ComponentModel property grids.
  /// </summary>
  [DefaultProperty("Name")]
  public abstract class CommBase : CommBaseInternal, ICommBase, System.ICloneable {
    #region Fields ==========================================
    /// <summary>
    /// Maps an Identity string to its instance for GetCommInstance, shared by every subclass. An
    /// entry is added the first time Identity is read or whenever it is assigned, and the old key
    /// is dropped when Identity is reassigned.
    /// </summary>
    protected static Dictionary<string, ICommBase> m_commInstances = null;
    /// <summary>
    /// One lock object for all static dictionaries; the static constructor, updatePropertyCache and
    /// the Identity accessors take it before writing.
    /// </summary>
    protected static object m_lock = new object();
    /// <summary>
    /// Caches proper (display) name to field name for getFieldNameFromProper. It is keyed by proper
    /// name alone, so one entry serves every CommBase type that asks for that proper name.
    /// </summary>
    protected static Dictionary<String, String> m_properNames = null;
    /// <summary>
    /// Per type FullName, maps each StateTypes key found on a StateProperty attribute to the
    /// property names under it, in reflection order. It is always built alongside m_propTypes, so
    /// both have the same type and StateTypes keys.
    /// </summary>
    protected static Dictionary<String, Dictionary<StateTypes, List<String>>> m_propNames = null;
    /// <summary>
    /// Per type FullName and StateTypes key, maps property name to the FieldTypes declared by its
    /// StateProperty attribute; GetLocalFieldsAndType iterates this structure.
    /// </summary>
    protected static Dictionary<String, Dictionary<StateTypes, Dictionary<String, FieldTypes>>> m_propTypes = null;

    protected bool m_isOpeningCSPFile = true;

    protected List<string> m_comparablePropertyNames;
    /// <summary>
    /// One event chain per group name. InstallChainHandlerForGroup and addChainedHandler create
    /// entries; UninstallChainHandlerForGroup closes the chain and removes the entry. Handlers
    /// added for a group with no entry are dropped.
    /// </summary>
    protected Dictionary<string, IEventChain<IEventChainArgs>> m_eventNotifyByType;
    /// <summary>
    /// Backing field for Identity; it stays null until Identity is first read, at which point a new
    /// GUID string is assigned and registered.
    /// </summary>
    protected string m_identity;
    protected bool m_includeAllNames;
    protected bool m_isClosingOut;
    /// <summary>
    /// Group name to property names, seeded in the constructor. GetPropertiesInGroup returns these
    /// lists themselves, so callers that modify them change this object's grouping.
    /// </summary>
    protected Dictionary<string, List<string>> m_propertiesInGroup;
    /// <summary>
    /// Returned by reference from GetPropertyGroups; the base constructor leaves it empty.
    /// </summary>
    protected List<string> m_propertyGroups;
    /// <summary>
    /// Restricts which groups addChainedHandler accepts; an empty list accepts any group. It is
    /// persisted as comma text through SupportedEventChainGroups.
    /// </summary>
    protected List<string> m_supportedEventChainGroups;
    /// <summary>
    /// Pattern checked by IsValidObjectName; a null or empty value disables the check, so any
    /// non-empty name is accepted.
    /// </summary>
    protected string m_validNamingRegex;
    private string m_description;
    private string m_name;
    private IContainerComm m_parent;
    private object m_tag;
    private string m_type;
    #endregion

    #region Constructors ==========================================
    /// <summary>
    /// Runs once before the first CommBase use, so the constructor can read the caches without a
    /// null check.
    /// </summary>
    static CommBase() {
      lock (m_lock) {
        m_propTypes = new Dictionary<string, Dictionary<StateTypes, Dictionary<string, FieldTypes>>>();
        m_propNames = new Dictionary<string, Dictionary<StateTypes, List<string>>>();
        m_commInstances = new Dictionary<string, ICommBase>();
        m_properNames = new Dictionary<string, string>();
      }
    }

    public CommBase() {
      // The cache is built once per concrete class, keyed by FullName. The check here is unlocked,
      // so updatePropertyCache repeats it before taking the lock.
      if (!m_propTypes.ContainsKey(this.GetType().FullName))
        this.updatePropertyCache();
      this.m_eventNotifyByType = new Dictionary<string, IEventChain<IEventChainArgs>>(); 
      this.m_supportedEventChainGroups = new List<string>();
      this.m_propertyGroups = new List<string>();
      this.m_propertiesInGroup = new Dictionary<string, List<string>>();
      // These group lists are plain names; nothing here checks them against real properties.
      this.m_propertiesInGroup["Common"] = new List<string>() { "Name", "Type", "Description", "FullType", "Tag" };
      this.m_propertiesInGroup["Admin"] = new List<string>() { "ValidNameRegex", "IsClosingOut", "MatchablePropertyNames", "HasBeenDisarmed" };
      this.m_propertiesInGroup["Misc"] = new List<string>() ;
    }
    #endregion

    #region Public Properties ==========================================
    /// <summary>
    /// Description of the object
    /// </summary>
    [StateProperty(FieldTypes.String255)]
    [Category("General"), Description("Description of the object")]
    virtual public string Description {
      get { return this.m_description; }
      // The change event fires whenever invokePropertyChange sees different object references, so
      // assigning an equal but distinct string instance still notifies listeners.
      set {
        string oldValue = this.m_description;
        this.m_description = value;
        this.invokePropertyChange("Description", oldValue, this.m_description);
      }
    }

    /// <summary>
    /// Full path name including namespace of the object
    /// </summary>
    [StateProperty(FieldTypes.String255)]
    [Category("General"), Description("Full path name including namespace of the object")]
    virtual public string FullType {
      // CommFactory.GetComm uses this value in getDefaultCopy and DuplicateV1 to create a new
      // instance of the same class. It has no setter, so setStateMap skips it (CanWrite is false)
      // even though it is written into state.
      get { return this.GetType().FullName; }
    }

    /// <summary>
    /// Name of the object
    /// </summary>
    [StateProperty(FieldTypes.String50)]
    [Category("Name"), Description("Name of the object")]
    virtual public string Name {
      get { return this.m_name; }
      set {
        // An identical name returns early without an event. Otherwise the value is sanitized
        // first: "Tank/1" becomes "Tank_1", and an empty value becomes getCommonName(), which is
        // derived from Type.
        if (this.m_name == value)
          return;
        string oldValue = this.m_name;
        string checkName = this.getSanitizedName(value);
        // A name rejected by ValidNameRegex leaves m_name unchanged and raises no event. The empty
        // branch is reached only when the common name itself is empty.
        if (this.IsValidObjectName(checkName) || (string.IsNullOrEmpty(checkName))) {
          // When a parent exists, a name already taken by a sibling is replaced by the parent's
          // next free variant; a change of case alone keeps the child's own name.
          if ((this.Parent != null) && (string.Compare(checkName, this.m_name, true) != 0) && (checkName != this.Parent.GetNextAvailableName(checkName))) 
            this.m_name = this.Parent.GetNextAvailableName(checkName);
          else if (string.IsNullOrEmpty(checkName)) 
            this.m_name = this.Parent.GetNextAvailableName(this.getCommonName());
          else
            this.m_name = checkName;
          // Raised after m_name is updated, so handlers reading Name see the new value.
          this.invokePropertyChange("Name", oldValue, this.m_name);
        }
      }
    }
    
    [Browsable(false)]
    virtual public string ObjectType {
      // The runtime class name without namespace; Type falls back to it, and the base name for new
      // children is built from it.
      get { return this.GetType().Name; }
    }


    /// <summary>
    /// Type of the object
    /// </summary>
    [StateProperty(FieldTypes.String255)]
    [Category("General"), Description("Type of the object")]
    virtual public string Type {
      get {
        // An unset or empty Type reports the class name. Assigning empty therefore restores the
        // default, and because the setter raises no change event, listeners are not told.
        if (string.IsNullOrEmpty(this.m_type)) return this.ObjectType;
        else return this.m_type;
      }
      set {
        this.m_type = value;
      }
    }

    /// <summary>
    /// Naming restriction regular expression.
    /// </summary>
    [StateProperty(FieldTypes.String255)]
    [Category("Name"), Description("Naming restriction regular expression.")]
    virtual public string ValidNameRegex {
      // No change event and no re-validation of the current Name; the pattern only affects later
      // Name assignments.
      get { return this.m_validNamingRegex; }
      set { this.m_validNamingRegex = value; }
    }



    /// <summary>
    /// Set to true by CloseOut before closeOut runs, so overrides of closeOut can see that shutdown
    /// is in progress.
    /// </summary>
    virtual public bool IsClosingOut { get { return this.m_isClosingOut; } }


    virtual public string MatchablePropertyNames {
     // Joins getComparableProperties with commas. The base list is empty; subclasses override that
     // method to name their matchable properties.
     get { return StringUtilities.JoinByComma(this.getComparableProperties()); }
    }

    [StateProperty(FieldTypes.Text)]
    [Category("Events"), Description("")]
    virtual public string SupportedEventChainGroups {
      get { return StringUtilities.JoinByComma(this.m_supportedEventChainGroups);  }
      // Replaces the whole list from comma text. Chains already installed in m_eventNotifyByType
      // are not removed when their group leaves the list.
      set { this.m_supportedEventChainGroups = StringUtilities.SplitByComma(value); }
    }

    /// <summary>
    /// The full state as a string.
    /// </summary>
    [Browsable(false)]
    [Category("General"), Description("The full state as a string.")]
    virtual public string AllState {
      // Collects Storage, Database and InternalProcessing properties, so unlike State it includes
      // InternalProcessing values such as Identity.
      get {
        StateBuilder builder = new StateBuilder();
        builder.InitiateStateAsStringInMemory(this.CurrentContext);
        this.getState(builder, StateTypes.Storage | StateTypes.Database | StateTypes.InternalProcessing, null, this.CurrentContext);
        string state;
        builder.GetStateAsString(out state, this.CurrentContext);
        return state;
      }
    }


    /// <summary>
    /// Marked InternalProcessing only, so GetNames() and State, which default to Storage, leave it
    /// out, and copies do not inherit the original's identity.
    /// </summary>
    [StateProperty(FieldTypes.String50, StateTypes.InternalProcessing)]
    public string Identity {
      get {
        // The GUID is created lazily on first read and registered at once, so GetCommInstance can
        // find any object whose Identity has been read.
        if (string.IsNullOrEmpty(this.m_identity)) {
          this.m_identity = Guid.NewGuid().ToString();
          lock (m_lock) 
            CommBase.m_commInstances[this.m_identity] = this;
        }
        return this.m_identity;
      }
      set {
        // The old key is removed before the new one is stored. Assigning null or empty unregisters
        // the object, and the next read then generates a fresh GUID. Reusing another object's
        // identity overwrites that registry entry.
        string oldID = this.m_identity;
        this.m_identity = value;
        lock (m_lock) {
          if ((oldID != null) && CommBase.m_commInstances.ContainsKey(oldID))
            CommBase.m_commInstances.Remove(oldID);
          if (!string.IsNullOrEmpty(this.m_identity))
            CommBase.m_commInstances[this.m_identity] = this;
        }
      }
    }

    [Browsable(false)]
    [Category("General"), Description("The object state as a string.")]
    virtual public string State {
      get { 
        // Serializes Storage properties only, through the string-in-memory builder, in the
        // Item/Local/Children layout of getState; the builder is retired before returning.
        StateBuilder builder = new StateBuilder();
        builder.InitiateStateAsStringInMemory(this.CurrentContext);
        this.getState(builder, null, this.CurrentContext);
        string state;
        builder.GetStateAsString(out state, this.CurrentContext);
        builder.Retire(this.CurrentContext);
        return state; 
      }
      set { 
        // Parses the string through a builder that may spill to the application's temporary
        // directory, then applies it with setState. setStateMap ignores the map unless its Name
        // matches this Name, is empty, or this Name is null.
        StateBuilder builder = new StateBuilder();
        builder.InitiateStateAsStringInMemory(this.CurrentContext);
        string content = value;
        builder.SetCurrentStateFromString(ref content, 
                                          this.CurrentContext.CurrentApplication.GetTemporaryDirectory(this.CurrentContext),
                                          this.CurrentContext);
        this.setState(builder, null, this.CurrentContext);
        builder.Retire(this.CurrentContext);
      }
    }

    [Browsable(false)]
    [Category("General"), Description("The object state as a dictionary.")]
    virtual public Dictionary<string, object> StateMap {
      get {
        // Writes state into an empty dictionary builder; getStateMap then returns it as a nested
        // dictionary keyed by property names, with "Comm" and "Comms" for nesting.
        StateBuilder builder = new StateBuilder();
        builder.InitiateStateAsDictionary(new Dictionary<string, object>(), this.CurrentContext);
        Dictionary<string, object> map = this.getStateMap(builder, null, this.CurrentContext);
        builder.Retire(this.CurrentContext);
        return map;
      }
      set {
        // The dictionary is first re-emitted as builder nodes by getStateXMLFromDictionary and
        // then read back by setState, so it follows the same name-matching rule as the State
        // setter.
        StateBuilder builder = new StateBuilder();
        builder.InitiateStateAsDictionary(value, this.CurrentContext);
        this.getStateXMLFromDictionary(builder, null, this.CurrentContext);
        this.setState(builder, null, this.CurrentContext);
        builder.Retire(this.CurrentContext);
      }
    }

    [Browsable(false)] 
    virtual public IAtomComm AsAtom {
      // Null when the concrete class does not implement IAtomComm; AsContainer works the same way
      // for IContainerComm.
      get { return this as IAtomComm; }
    }

    [Browsable(false)] 
    virtual public IContainerComm AsContainer { 
      get { return this as IContainerComm; }
    }

    [Browsable(false)]
    virtual public UNSContextSpace.ICommContext CurrentContext {
      // Resolved on every access through the ApplicationManager singleton's current session. The
      // setter discards the value, so the context cannot be overridden per object.
      get { return ApplicationManager.Instance.CurrentApplication.Session.CurrentContext; }
      set {}
    }

    /// <summary>
    /// If true, then this object has been permanently disabled and unusable. 
    /// </summary>
    [Category("Status"), Description("If true, then this object has been permanently disabled and unusable.")]
    override public sealed bool HasBeenDisarmed {
      // Sealed so subclasses cannot change how the disarmed flag is read; the value comes from
      // CommBaseInternal.
      get { return base.HasBeenDisarmed; }
    }


    [Browsable(false)]
    virtual public IContainerComm Parent { get { return this.m_parent; } }

    [Browsable(false)]
    virtual public object Tag { 
      get { return this.m_tag;}
      set {this.m_tag = value;}
    }

    public event PropertyChangeHandler PropertyChange;
    #endregion
    #region Public Methods ==========================================

    /// <summary>
    /// Returns null for an unknown identity. The lookup itself takes no lock, and a null identity
    /// makes Dictionary.ContainsKey throw ArgumentNullException.
    /// </summary>
    public static ICommBase GetCommInstance(string identity) {
      if (m_commInstances.ContainsKey(identity))
        return m_commInstances[identity];
      return null;
    }

    /// <summary>
    /// Null or empty names always fail. With no pattern set, any other name passes. Regex.IsMatch
    /// succeeds on a match anywhere in the name unless the pattern is anchored: "ab1" passes
    /// "[0-9]" but fails "^[a-z]+$".
    /// </summary>
    public virtual bool IsValidObjectName(string name) {
      if (string.IsNullOrEmpty(name)) return false;
      if (string.IsNullOrEmpty(this.ValidNameRegex) ||
          System.Text.RegularExpressions.Regex.IsMatch(name, this.ValidNameRegex, System.Text.RegularExpressions.RegexOptions.Singleline))
        return true;
      return false;
    }
    #endregion
    #region Protected Methods ==================================
    protected virtual void addContextInfo(ICommContext context) {
      // Publishes this object as the context's "CurrentNode" item; FindObject and ParseField set
      // CurrentNode directly instead.
      context.AddObjectItem("CurrentNode", this);
    }

    [LaunchableMethod("Base")]
    virtual public bool CanUpdateProperty(string propertyName) {
      return true;
    }
    
    [LaunchableMethod("Container")]
    virtual public void CloseOut(ICommContext context) {
      // The flag is raised before closeOut, whose base version detaches this object from its
      // parent.
      this.m_isClosingOut = true;
      this.closeOut(context);
    }

    public void ForceParentAssignment(IContainerComm parent) {
      // Sets the parent link without calling the container's Add, so the container's own child
      // list is not updated.
      this.m_parent = parent;
    }

    [LaunchableMethod("Base")]
    virtual public void Invalidate() {
      // Propagates to the parent so a change is reported up the tree; with no parent it does
      // nothing.
      if (this.Parent != null)
      this.Parent.Invalidate();

    }


    [LaunchableMethod("Base")]
    virtual public bool IsDescendentOf(IContainerComm obj) {
      // Compares references while walking up. The object itself is not its own descendant, and a
      // null obj always gives false.
      var ancestor = this.Parent;
      while (ancestor != null) {
        if (ancestor == obj) return true;
        else ancestor = ancestor.Parent;
      }
      return false;
    }

    [LaunchableMethod("Base")]
    virtual public void RemoveFromParent() {
      // The container removes the child first, and then the link is cleared. Without a parent
      // nothing happens.
      if (this.Parent != null) {
        this.Parent.Remove(this);
        this.m_parent = null;
      }
    }
    #endregion

    #region Public Methods ==========================================
    #region ICommFieldWork ============================
    [LaunchableMethod("Fields")]
    virtual public List<FieldInfoPacket> GetAllFieldsAndType() {
      // In this class the "All" and "Local" variants return the same packets; subclasses can widen
      // "All".
      return this.GetAllFieldsAndType(StateTypes.Storage);
    }

    [LaunchableMethod("Fields")]
    virtual public List<FieldInfoPacket> GetAllFieldsAndType(StateTypes type) {
      return this.GetLocalFieldsAndType(type);
    }

    [LaunchableMethod("Fields")]
    virtual public List<FieldInfoPacket> GetLocalFieldsAndType() {
      return this.GetLocalFieldsAndType(StateTypes.Storage);
    }

    [LaunchableMethod("Fields")]
    virtual public List<FieldInfoPacket> GetLocalFieldsAndType(StateTypes type) {
      // A cache key is included when it shares any flag with the requested types. For example, a
      // property cached under Storage|Database is returned for Storage alone. Each value is read
      // live by reflection, and null values become an empty display string.
      List<FieldInfoPacket> packets = new List<FieldInfoPacket>();
      string fullType = this.GetType().FullName;
      foreach (StateTypes mtype in m_propTypes[fullType].Keys) {
        if ((mtype & type) > 0) {
          foreach (string fieldName in m_propTypes[fullType][mtype].Keys) {
            PropertyInfo prop = PropertyLookup.GetPropertyCached(this.GetType(), fieldName);
            if (prop != null && prop.CanRead) {
              object val = prop.GetValue(this, null);
              string sval = string.Empty;
              if (val != null) sval = val.ToString();
              // The proper name comes from StringUtilities.GetProperName; the trailing arguments
              // are fixed defaults, and IsAtom is false for every packet built here.
              packets.Add(new FieldInfoPacket(fieldName, this.getProperFromFieldName(fieldName), m_propTypes[fullType][mtype][fieldName], val, sval, "", false, 0));
            }
          }
        }
      }
      return packets;
    }
    #endregion


    // Denote what names we have that should automatically get handled??
    public virtual List<string> GetNames() {
      return this.GetNames(StateTypes.Storage);
    }

    // Denote what names we have that should automatically get handled??
    [LaunchableMethod("Base")]
    public virtual List<string> GetNames(StateTypes type) {
      // Uses the same flag-overlap rule as GetLocalFieldsAndType. Both caches share their keys, so
      // localNames[mtype] always exists; names come out grouped by cache key.
      string fullType = this.GetType().FullName;
      var localNames = m_propNames[fullType];
      List<string> names = new List<string>();
      foreach (StateTypes mtype in m_propTypes[fullType].Keys) {
        if ((mtype & type) > 0) {
          names.AddRange(localNames[mtype]);
        }
      }
      return names;
    }


    // Denote what names we have that should automatically get handled??
    [LaunchableMethod("Base")]
    virtual public List<CBPair<string, object>> GetNamesAndValues() {
      return this.GetNamesAndValues(StateTypes.Storage);
    }

    // Denote what names we have that should automatically get handled??
    [LaunchableMethod("Base")]
    virtual public List<CBPair<string, object>> GetNamesAndValues(StateTypes types) {
      // Every name gets a pair even when the property is missing, unreadable or null; the value is
      // then null.
      List<CBPair<string, object>> pairs = new List<CBPair<string, object>>();
      List<string> names = this.GetNames(types);
      foreach (string name in names) {
        object value = null;
        PropertyInfo prop = PropertyLookup.GetPropertyCached(this.GetType(), name);
        if ((prop != null) && prop.CanRead) {
          value = prop.GetValue(this, null);
        }
        pairs.Add(new CBPair<string, object>(name, value));
      }
      return pairs;
    }

    #region Copy Properties ==========================================
    #region ICommDuplicate ===================
        #region Copy Properties ==========================
    virtual public void CopyAllPropertiesTo(ICommBase other, bool recurseChildren, DuplicationTypes dupType, ICommContext context) {
      // Only non-atom, non-null Storage values are pushed through the target's
      // SetPropertyOrAtomValue, so a null in the source never clears a value in the copy. The
      // recurseChildren argument plays no part here.
      List<FieldInfoPacket> packets = this.GetLocalFieldsAndType(StateTypes.Storage);
      foreach (FieldInfoPacket packet in packets) {
        if ((!packet.IsAtom) && (packet.Value != null))
          other.SetPropertyOrAtomValue(packet.FieldName, packet.Value);
      }
      // Containers do not get PostDuplicate from this method.
      if (!(other is IContainerComm))
        other.PostDuplicate(this, dupType, DuplicationStatus.AfterApplyingState, context.CurrentReporter, context);
    }
    #endregion

        #region Duplication ==========================
    [LaunchableMethod("Duplicate")]
    virtual public ICommBase Duplicate(string name) {
      // The copy is made with no parent. The name is then assigned through the Name setter, so
      // sanitizing and regex rules apply to it.
      ICommBase ret = this.Duplicate(this.CurrentContext);
      ret.Name = name;
      return ret;
    }

    [LaunchableMethod("Duplicate")]
    virtual public ICommBase Duplicate(ICommContext context) {
      // Passing a null parent makes DuplicateDirect skip parenting and just name the copy.
      return this.Duplicate(this.Name, null, null, context);
    }

    [LaunchableMethod("Duplicate")]
    virtual public ICommBase Duplicate(string name, IContainerComm parent, IContainerComm infoRec, ICommContext context) {
      Dictionary<string, object> info = new Dictionary<string,object>();
      info["Name"] = name;
      return this.DuplicateDirect(parent, infoRec, DuplicationTypes.ForUse, info, context);
    }

    [LaunchableMethod("Duplicate")]
    virtual public ICommBase DuplicateDirect(IContainerComm parent, IContainerComm infoRec, DuplicationTypes dupType, Dictionary<string, object> info, ICommContext context) {
      // Parenting is skipped when parent is null or info holds "SkipParenting" as true. A non-bool
      // value under that key makes the cast throw InvalidCastException.
      bool skipParenting = ((parent == null) || ((info != null) && (info.ContainsKey("SkipParenting")) && ((bool)info["SkipParenting"])));
      // The name comes from info["Name"] only when it is a string; otherwise the original's name
      // is reused.
      string newName = ((info != null) && info.ContainsKey("Name") && (info["Name"] is string)) ? (string)info["Name"] : this.Name;
      ICommBase copy = this.GetDefaultCopy(true, infoRec, context);
      if (infoRec != null)
        infoRec.DuplicateStatusInformer(this, copy, dupType, DuplicationStatus.BeforeApplyingState, info, context);
      if (!skipParenting) {
        // An existing child with the same name is replaced through the indexer rather than
        // renamed.
        if (parent.Contains(newName))
          parent[newName] = copy;
        else
          parent.Add(newName, copy);
      } else
        copy.Name = newName;
      // Copying also copies the Storage property Name, which would overwrite the new name. That is
      // why newName is assigned again afterwards.
      this.CopyAllPropertiesTo(copy, true, dupType, context);
      copy.Name = newName;
      return copy;
    }

    [LaunchableMethod("Duplicate")]
    virtual public ICommBase DuplicateLimited(string name, IContainerComm parent, IContainerComm infoRec, List<string> names, IReporter reporter, ICommContext context) {
      // A bare copy without children; the info dictionary passed to the informer is empty.
      ICommBase copy = this.GetDefaultCopy(false, infoRec, context);
      Dictionary<string, object> info = new Dictionary<string, object>();
      if (infoRec != null)
        infoRec.DuplicateStatusInformer(this, copy, DuplicationTypes.ForUse, DuplicationStatus.BeforeApplyingState, info, context);
      // When the parent accepts the copy, it is added under the original's Name and the name
      // argument is ignored. For example, duplicating "Pump1" with name "Pump2" into an accepting
      // parent adds it as "Pump1". The name argument is used only when no parent takes it.
      if ((parent != null) && parent.CanAddObject(copy))
        parent.Add(this.Name, copy);
      else
        copy.Name = name;
      // Only the listed properties are copied, and null values are skipped so the copy keeps its
      // defaults.
      foreach(string propName in names) {
        Type type; IAtomComm atom;
        object val = this.GetPropertyOrAtomValue(propName, false, out type, out atom);
        if (val != null)
          copy.SetPropertyOrAtomValue(propName, val);
      }
      if (infoRec != null)
        infoRec.DuplicateStatusInformer(this, copy, DuplicationTypes.ForUse, DuplicationStatus.AfterApplyingState, info, context);
      copy.PostDuplicate(this, DuplicationTypes.ForUse, DuplicationStatus.AfterApplyingState, reporter, context);
      return copy;
    }

    [LaunchableMethod("Duplicate")]
    virtual public ICommBase DuplicateShallow(string name, IContainerComm parent, IContainerComm infoRec, IReporter reporter, ICommContext context) {
      Dictionary<string, object> info = new Dictionary<string, object>();
      // Same flow as DuplicateLimited, except that every field from GetAllFieldsAndType is copied;
      // unlike CopyAllPropertiesTo, it does not filter on IsAtom.
      ICommBase copy = this.GetDefaultCopy(false, infoRec, context);
      if (infoRec != null)
        infoRec.DuplicateStatusInformer(this, copy, DuplicationTypes.ForUse, DuplicationStatus.BeforeApplyingState, info, context);
      if ((parent != null) && parent.CanAddObject(copy))
        parent.Add(this.Name, copy);
      else
        copy.Name = name;
      List<FieldInfoPacket> packets = this.GetAllFieldsAndType();
      foreach (FieldInfoPacket packet in packets) {
        if (packet.Value != null)
          copy.SetPropertyOrAtomValue(packet.FieldName, packet.Value);
      }
      if (infoRec != null)
        infoRec.DuplicateStatusInformer(this, copy, DuplicationTypes.ForUse, DuplicationStatus.AfterApplyingState, info, context);
      copy.PostDuplicate(this, DuplicationTypes.ForUse, DuplicationStatus.AfterApplyingState, reporter, context);
      return copy;
    }

    /// <summary>
    /// Called on the informer container at the stages BareCopy/AfterInstantiation,
    /// BeforeApplyingState and AfterApplyingState; the base implementation does nothing.
    /// </summary>
    virtual public void DuplicateStatusInformer(ICommBase orig, ICommBase copy, DuplicationTypes dupType, DuplicationStatus status, Dictionary<string, object> info, ICommContext context) {}

    /// <summary>
    /// Returns a default copy of the object.
    /// </summary>
    [LaunchableMethod("Duplicate")]
    virtual public ICommBase GetDefaultCopy(bool includeChildren, IContainerComm recInfo, ICommContext context) {
      // Delegates to getDefaultCopy, which creates a fresh instance of the same class.
      return this.getDefaultCopy(recInfo, context);
    }


    virtual public void GetState(StateBuilder builder, StateTypes types, IReporter reporter, ICommContext context) {
      this.getState(builder, types, reporter, context);
    }

    [LaunchableMethod("Duplicate")]
    virtual public void PostDuplicate(ICommBase from, DuplicationTypes dupType, DuplicationStatus dupStatus, IReporter reporter, ICommContext context) {
    }

    virtual public void SetState(StateBuilder builder, IReporter reporter, ICommContext context) {
      this.setState(builder, reporter, context);
    }

    virtual public void SetStateMap(StateBuilder builder, Dictionary<string,object> stateDict, IReporter reporter, ICommContext context) {
      // An uninitialized builder is set up as a dictionary builder. One already reading is reset
      // to the given dictionary. One that is writing keeps its current content.
      if (builder.Status == StateBuilder.BuilderStatusType.Uninitialized)
        builder.InitiateStateAsDictionary(stateDict, context);
      else if (builder.Status != StateBuilder.BuilderStatusType.Writing) 
        builder.SetCurrentStateFromDictionary(stateDict, context);
      // Any other builder type is reset to an empty string state, and the dictionary is replayed
      // as nodes so setState can read it back.
      if (builder.CurrentType != StateBuilder.BuilderType.InMemoryDictionary) {
        string state = string.Empty;
        builder.SetCurrentStateFromString(ref state, context.CurrentApplication.GetTemporaryDirectory(context), context);
        this.getStateXMLFromDictionary(builder, null, context);
      }
      this.setState(builder, null, context);  
    }
    #endregion

    protected virtual ICommBase getDefaultCopy(IContainerComm infoRec, ICommContext context) {
      // The new instance has default values, and infoRec hears about it at the AfterInstantiation
      // stage.
      var copy = CommFactory.GetComm(this.FullType);
      if (infoRec != null)
        infoRec.DuplicateStatusInformer(this, copy, DuplicationTypes.BareCopy, DuplicationStatus.AfterInstantiation, new Dictionary<string, object>(), context);
      return copy;
    }
    #endregion ====================
    
    [LaunchableMethod("Retiring")]
    virtual public ICommBase DuplicateV1(string name, ICommContext context) {
      return DuplicateV1(name, null, null, null, context);
    }



    [LaunchableMethod("Retiring")]
    virtual public ICommBase DuplicateV1(string name, IContainerComm parent, IContainerComm infoRec, IReporter reporter, ICommContext context) {
      // The state is written into a dictionary-backed builder and then pulled out as a dictionary,
      // which is applied to a new instance of the same class.
      StateBuilder builder = new StateBuilder();
      builder.InitiateStateAsDictionary(new Dictionary<string, object>(), context);
      string filename = string.Empty;
      builder.SetCurrentStateFromString(ref filename, context.CurrentApplication.GetTemporaryDirectory(context), context);
      this.getState(builder, reporter, context);
      Dictionary<string, object> map = builder.GetStateAsDictionary(context);
      builder.Retire(context);
      StateBuilder freshBuilder = new StateBuilder();
      var instance = CommFactory.GetComm(this.FullType);
      // The name must match before SetStateMap, because setStateMap applies a map only when its
      // Name equals the target's Name.
      instance.Name = this.Name;
      instance.SetStateMap(freshBuilder, map, reporter, context);
      freshBuilder.Retire(context);
      // The parent adds the copy under the original's name when it accepts it; otherwise the copy
      // is renamed to the given name.
      if ((parent != null) && (parent.CanAddObject(instance)))
        parent.Add(this.Name, instance);
      else
        instance.Name = name;
      instance.PostDuplicate(this, DuplicationTypes.ForUse, DuplicationStatus.AfterApplyingState, reporter, context);
      return instance;
    }
    #endregion =========================
    #region IQueryable ==================================
    #region Connections =========================
    public virtual T FindObject<T>(string path, ICommContext context) where T : ICommBase {
      if (!string.IsNullOrEmpty(path)) {
      // Setting CurrentNode makes the path resolve relative to this object. An empty path, no
      // match, or a result of a different type returns default(T).
      context.CurrentNode = this;
        ICommBase target = PathComm.FindObject(path, false, false, context); 
        if (target is T) 
          return (T)target;
      }
      return default(T);
    }
    #endregion =========================
    #region Containment =========================
    [LaunchableMethod("Base")]
    virtual public ICommBase GetChildByFormattedName(string name, string formatField) {
      // The base class has no children, so every child lookup returns null unless overridden or,
      // for index and name, this is a container.
      return null;
    }

    [LaunchableMethod("Base")]
    virtual public ICommBase GetChildByIndex(int index) {
      if (this is IContainerComm)
        return (this as IContainerComm)[index];
      return null;
    }

    [LaunchableMethod("Base")]
    virtual public ICommBase GetChildByName(string name) {
      if (this is IContainerComm)
        return (this as IContainerComm)[name];
      return null;
    }

    virtual public T GetCommParent<T>() where T : ICommBase {
      // Returns the nearest ancestor of type T, checking from the parent upward; this object
      // itself is not considered.
      var cur = this.Parent;
      while (cur != null) {
        if (cur is T) {
          return (T)cur;
        }
        cur = cur.Parent;
      }
      return default(T);
    }

    [LaunchableMethod("Base")]
    virtual public IContainerComm GetCommParentByName(string byName) {
      // Compares names exactly and case-sensitively, returning the first match upward from the
      // parent.
      var cur = this.Parent;
      while (cur != null) {
        if (cur.Name == byName) return cur;
        cur = cur.Parent;
      }
      return null; 
    }

    virtual public List<ICommBase> GetCommParentsByNameValue(string byName, object byVal) {
      var parents = new List<ICommBase>();
      var cur = this.Parent;
      while (cur != null) {
        // Each ancestor is checked for a readable property named byName. object.Equals compares
        // boxed values by value, so 5 matches 5. Ancestors lacking the property are skipped.
        PropertyInfo prop = PropertyLookup.GetPropertyCached(cur.GetType(), byName);
        if ((prop != null) && prop.CanRead &&
            object.Equals(prop.GetValue(cur, null), byVal)) {
          parents.Add(cur);
        }
        cur = cur.Parent;
      }
      return parents;
    }

    [LaunchableMethod("Base")]
    virtual public List<ICommBase> GetCommParentsByType(string ofType) {
      var parents = new List<ICommBase>();
      var cur = this.Parent;
      while (cur != null) {
        // Matches only the exact runtime class name, not base classes; GetNextCommParentByType
        // also accepts CommFactory's type relations.
        if (cur.GetType().Name == ofType)
          parents.Add(cur);
        cur = cur.Parent;
      }
      return parents;
    }

    public virtual string GetCurrentNamePath() {
      // Builds the path from the root down; a child "Item" under "Group" under "Root" yields
      // "/Root/Group/Item".
      string path = "/"+this.Name;
      var cur = this.Parent;
      while (cur != null) {
        path = "/" + cur.Name + path;
        cur = cur.Parent;
      }
      return path;
    }

    [LaunchableMethod("Base")]
    virtual public string GetFormattedField(string fieldName, string formatFieldName) {
      return string.Empty;
    }

    [LaunchableMethod("Base")]
    virtual public int GetIndexInParent() {
      // With no parent the result is 0, the same as the first child's index.
      if (this.Parent != null)
        return this.Parent.GetChildIndex(this.Name);
      return 0;
    }

    [LaunchableMethod("Base")]
    virtual public IContainerComm GetNextCommParentByType(string ofType) {
      var cur = this.Parent;
      while (cur != null) {
        // Returns the nearest match. After the loop cur is null, so null means no ancestor
        // matched.
        if ((cur.GetType().Name == ofType) || CommFactory.IsCommTypeOfType(cur.FullType, ofType))
          return cur;
        cur = cur.Parent;
      }
      return cur;
    }

    [LaunchableMethod("Base")]
    virtual public T GetNextParentByType<T>() where T : IContainerComm {
      // GetParents is root-first; reversing it makes the search start at the nearest ancestor.
      var parents = this.GetParents();
      parents.Reverse();
      foreach (var parent in parents) {
        if (parent is T)
          return (T)parent;
      }
      return default(T);
    }

    [LaunchableMethod("Base")]
    virtual public IGuidComm GetParentGuid() {
      // Returns the nearest ancestor that implements IGuidComm, or null when none does.
      var cur = this.Parent;
      while (cur != null) {
        if (cur is IGuidComm)
          return (IGuidComm)cur;
        cur = cur.Parent;
      }
      return null;
    }


    /// <summary>
    /// Inserting at index 0 while walking upward leaves the root first and the direct parent last.
    /// </summary>
    virtual public List<IContainerComm> GetParents() {
      var parents = new List<IContainerComm>();
      var cur = this.Parent;
      while (cur != null) {
        parents.Insert(0, cur);
        cur = cur.Parent;
      }
      return parents;
    }

    [LaunchableMethod("Base")]
    virtual public string GetRelativePath(ICommBase other, ICommContext context) {
      // Both ancestor chains are root-first, and a container adds itself to its own chain.
      // Example: a non-container C in /R/A with target D in /R/B gives own [R,A] and other [R,B].
      // Shared prefix i=1, one "../" for A, then "B/" and "D", giving "../B/D". The result is
      // empty when the roots differ or either chain is empty.
      string path = string.Empty;
      var ownParents = this.GetParents();
      var otherParents = other.GetParents();
      if (this is IContainerComm)
        ownParents.Add(this as IContainerComm);

      if (ownParents.Count > 0 && otherParents.Count > 0) {
        int i = 0;
        if (ownParents[i] == otherParents[i]) {
          i++;
          while ((i < ownParents.Count) && (i < otherParents.Count) && (ownParents[i] == otherParents[i]))
            i++;
          var builder = new StringBuilder();
          if (i == ownParents.Count) builder.Append("./");
          else {
            for (int j = i; j < ownParents.Count; j++) {
              builder.Append("../");
            }
          }
          if (i < otherParents.Count) {
            for (int j = i; j < otherParents.Count; j++) {
              builder.Append(otherParents[j].Name);
              builder.Append("/");
            }
            builder.Append(other.Name);
          }
          else if (i == otherParents.Count)
            builder.Append(other.Name);
          path = builder.ToString();
        }
      }
      return path;
    }
    #endregion =========================
    #region Fields =========================
    [LaunchableMethod("Properties")]
    virtual public bool CanFieldNameBeProper(string fieldName) {
      // Returns true only when GetProperFieldName produces null or an empty string for the field
      // name.
      return string.IsNullOrEmpty(this.GetProperFieldName(fieldName));
    }

    [LaunchableMethod("Properties")]
    virtual public string GetProperFieldName(string fieldName) {
      return StringUtilities.GetProperName(fieldName);
    }

    [LaunchableMethod("Properties")]
    virtual public string GetProperShortFieldName(string fieldName) {
      return StringUtilities.GetFinalProperShortName(fieldName);
    }

    [LaunchableMethod("Properties")]
    virtual public bool HasFieldName(string fieldName) {
      // Checks only names cached under the exact Storage key. A property cached under a combined
      // key, or under InternalProcessing like Identity, is not counted.
      return (CommBase.m_propNames.ContainsKey(this.FullType) &&
              (CommBase.m_propNames[this.FullType][StateTypes.Storage].Contains(fieldName)));
    }
    #endregion =========================
    #region FileBased =========================
    [LaunchableMethod("File")]
    public void LoadComm(string filename) {
      // Loads a separate instance from disk and copies its state string into this one, so the
      // name-matching rule of setStateMap applies. The tree is then invalidated upward.
      this.State = CommFactory.LoadCommFromDisk(filename, this.CurrentContext).State;
      this.Invalidate();
    }

    virtual public void NotifyContainerChange(string change, object info) {
    }

    [LaunchableMethod("Properties")]
    // Run as the expected type
    virtual public string ParseField(string fieldName, ParseTypes parseType, ICommContext context) { 
      // The field is converted to a string first, and CurrentNode points at this object so scripts
      // and templates resolve relative names from here. Any unlisted parse type falls through to
      // NoParsing.
      string data = StringUtilities.ConvertObjectToString(this.GetProperty(fieldName));
      string output = string.Empty;
      context.CurrentNode = this;

      switch (parseType) {
        case ParseTypes.RunAsScript:
          output = ScriptComm.RunScript(data, context);
          break;
        case ParseTypes.RunAsTemplate:
          output = TemplateComm.RunTemplate(data, context);
          break;
        case ParseTypes.RunAsScriptNoNewLines:
          output = ScriptComm.RunScript(data, context).Replace(Environment.NewLine, "");
          break;
        case ParseTypes.RunAsTemplateNoNewLines:
          output = TemplateComm.RunTemplate(data, context).Replace(Environment.NewLine, "");
          break;
        case ParseTypes.VariableReplaceOnlyNoNewLines:
          // A disabled temporary script performs variable replacement through PostProcess without
          // running code; the NoNewLines variants also strip Environment.NewLine.
          ScriptComm SC = new ScriptComm();
          SC.Name = "Temporary Script";
          SC.Value = data;
          SC.ScriptEnabled = false;
          output = SC.PostProcess(data, context).Replace(Environment.NewLine, "");
          break;
        case ParseTypes.VariableReplaceOnly:
          SC = new ScriptComm();
          SC.Name = "Temporary Script";
          SC.Value = data;
          SC.ScriptEnabled = false;
          output = SC.PostProcess(data, context);
          break;
        default:
        case ParseTypes.NoParsing:
          output = data;
          break;
      }
      return output;
    }

    [LaunchableMethod("File")]
    virtual public void SaveComm(string filename) {
      // Writes through CommFactory using the ambient context; LoadComm reads the same format back.
      CommFactory.SaveCommToDisk(filename, this, this.CurrentContext);
    }

    [LaunchableMethod("Base")]
    override public string ToString() {
      // For example, an object named "Pump1" whose Type is "Valve" shows as "Pump1 [Valve]".
      return this.Name + " [" + this.Type + "]";
    }
    #endregion =========================
    #region Values =========================
    #region Properties ==================
    #region Change Values =================
    [LaunchableMethod("Properties")]
    virtual public object GetProperty(string name) {
      // Returns null for a missing, write-only or null-valued property, so callers cannot tell
      // these cases apart.
      object ret = null;
      PropertyInfo prop = PropertyLookup.GetPropertyCached(this.GetType(), name);
      if ((prop != null) && prop.CanRead && (prop.PropertyType != null))
        ret = prop.GetValue(this, null);
      return ret;
    }


    [LaunchableMethod("Properties")]
    virtual public Type GetPropertyType(string name) {
      Type type = null;
      PropertyInfo prop = PropertyLookup.GetPropertyCached(this.GetType(), name);
      if ((prop != null) && prop.CanRead && (prop.PropertyType != null))
        type = prop.PropertyType;
      return type;
    }

    [LaunchableMethod("Properties")]
    virtual public void SetProperty(string name, object value) {
      // CanUpdateProperty can veto any write here; setPropertyValue checks it again before
      // assigning.
      if (!this.CanUpdateProperty(name)) return;
      PropertyInfo prop = PropertyLookup.GetPropertyCached(this.GetType(), name);
      if ((prop != null) && prop.CanWrite && (prop.PropertyType != null)) 
        this.setPropertyValue(prop, value);
    }


    public object Clone() {
      // The copy goes into a new SimpleContainerComm, with a second one receiving the informer
      // calls, rather than into this object's parent.
      IContainerComm parent = new SimpleContainerComm();
      IContainerComm infoRec = new SimpleContainerComm();
      return this.Duplicate(this.Name, parent, infoRec, this.CurrentContext);
    }
    #endregion ==============================
    #region Test Values =================
    [LaunchableMethod("Base")]
    virtual public bool IsOfType(string type) {
      return CommFactory.IsOfType(this.GetType(), type);
    }

    [LaunchableMethod("Base")]
    virtual public void ResetName() {
      // Names the object after its common name, letting the parent choose the next free variant so
      // siblings are not duplicated.
      if (this.Parent != null)
        this.Name = this.Parent.GetNextAvailableName(this.getCommonName());
      else
        this.Name = this.getCommonName();
    }

    // Generally only non basic types
    virtual public bool CanBeUsedInSearchResult(ICommContext context) {
      // Excluded when this container or any ancestor disables searching its contents.
      if (this is IContainerComm && (this as IContainerComm).DisableSearchingAnyContents)
         return false;

      foreach (var parent in this.GetParents()) {
        if (parent.DisableSearchingAnyContents)
          return false;
      }
      return true;
    }

    // Generally only non basic types
    virtual public bool CanMergeProperty(string name, ICommContext context) {
      // "GUID" is never merged, nor is anything returned by getNotCopiableProperties.
      return ((name != "GUID") && !getNotCopiableProperties().Contains(name));
    }

    /// <summary>
    /// Returns status information for the object, as text or HTML depending on the supplied info.
    /// </summary>
    /// <param name="info"></param>
    /// <param name="context"></param>
    virtual public StringBuilder GetStatusInformation(Dictionary<string, object> info, ICommContext context) {
      // The base class returns an empty builder, so ToHTMLQuickSummary yields an empty string
      // unless this is overridden.
      return new StringBuilder();
    }


    [LaunchableMethod("CSV Merge")]
    virtual public void MergeCVSFiles(string origFilename, string newInputFilename, string outputResultFilename, string matchingFields) {
      // Splits the comma-separated key field names and passes the file work to DataUtilities.
      List<string> mFields = StringUtilities.SplitByComma(matchingFields);
      DataUtilities.MergeCVSData(origFilename, newInputFilename, outputResultFilename, mFields);
    }

    virtual public void MergeProperty(string propertyName, ICommBase comm, MergeTypes mergeType, ICommContext context) {
      // Pushes this object's value into comm. The operands are typed object, so != compares
      // references, and boxed value types are copied even when equal. Null source values never
      // overwrite.
      object val = this.GetProperty(propertyName);
      if ((val != null) && (comm.GetProperty(propertyName) != val))
        comm.SetProperty(propertyName, val);
    }

    virtual public void MergePropertyOrAtomValue(string propertyName, ICommBase comm, MergeTypes mergeType, ICommContext context) {
      // Same as MergeProperty but through the property-or-atom accessors, which in this class
      // behave exactly like GetProperty and SetProperty.
      object val = this.GetPropertyOrAtomValue(propertyName, false);
      if ((val != null) && (comm.GetPropertyOrAtomValue(propertyName, false) != val))
        comm.SetPropertyOrAtomValue(propertyName, val);
    }

    [LaunchableMethod("Data")]
    virtual public void MergeWith(ICommBase comm, MergeTypes mergeType, List<string> excluded, List<string> required, IContainerComm recInfo, ICommContext context) {
      this.MergeWith(comm, comm, mergeType, excluded, required, recInfo, context);
    }

    [LaunchableMethod("Data")]
    virtual public void MergeWith(ICommBase root, ICommBase comm, MergeTypes mergeType, List<string> excluded, List<string> required, IContainerComm recInfo, ICommContext context) {
      // Iterates this object's local Storage fields. excluded must not be null. required is
      // consulted only when the mergeType has DoOnlyRequired, and then only listed fields are
      // merged. PostMergeProperties runs after every field.
      List<FieldInfoPacket> packets = this.GetLocalFieldsAndType();
      foreach (FieldInfoPacket packet in packets) {
        if (this.CanMergeProperty(packet.FieldName, context) && !excluded.Contains(packet.FieldName)) {
          if (!mergeType.HasFlag(MergeTypes.DoOnlyRequired) || required.Contains(packet.FieldName)) {
            this.MergeProperty(packet.FieldName, comm, mergeType, context);
          }
        }
      }
      this.PostMergeProperties(comm, mergeType, context);
    }

    virtual public void PostContruct(ICommContext context) {}

    #endregion ==============================
    #region Events ==================
    virtual public void AddChainedEventHandler(string group, EventChainHandlerDlgt<IEventChainArgs> fcn, ICommContext context) {
      // Handlers for a group without an installed chain are dropped silently, so install the group
      // first.
      if (!this.m_eventNotifyByType.ContainsKey(group))
        return;
      this.m_eventNotifyByType[group].ChainedEvent += new EventChainHandlerDlgt<IEventChainArgs>(fcn);
    }

    virtual public void InstallChainHandlerForGroup(string group, ICommContext context) {
      // Creates a chain only if the group has none, and ignores m_supportedEventChainGroups.
      if (!this.m_eventNotifyByType.ContainsKey(group))
        this.m_eventNotifyByType[group] = new EventChain<IEventChainArgs>();
    }

    virtual public void InstallChainHandlersForGroup(List<string> groups, ICommContext context) {
      foreach (string group in groups) {
        // Goes through addChainedHandler, which respects the supported-groups list and replaces
        // any existing chain for the group.
        this.addChainedHandler(group, new EventChain<IEventChainArgs>());
      }
    }

    virtual public void RemoveChainedEventHandler(string group, EventChainHandlerDlgt<IEventChainArgs> fcn, ICommContext context) {
      if (!this.m_eventNotifyByType.ContainsKey(group))
        return;
      // Removing a handler from an uninstalled group does nothing.
      this.m_eventNotifyByType[group].ChainedEvent -= new EventChainHandlerDlgt<IEventChainArgs>(fcn);
    }

    virtual public void UninstallChainHandlerForGroup(string group, ICommContext context) {
      // The chain is closed out with this object as owner before its entry is removed, so later
      // Add calls for the group are ignored.
      if (this.m_eventNotifyByType.ContainsKey(group)) {
        this.m_eventNotifyByType[group].CloseOut(this);
        this.m_eventNotifyByType.Remove(group);
      }
    }

    virtual public void UninstallChainHandlersForGroup(List<string> groups, ICommContext context) {
      foreach (string group in groups) {
        this.UninstallChainHandlerForGroup(group, context);
      }
    }
    #endregion ==============================
    #region IConverter ==========================
    virtual protected void addChainedHandler(string group, IEventChain<IEventChainArgs> eventChain) {
      // Accepts the group when no supported groups are declared or the group is listed; otherwise
      // the chain is dropped.
      if ((this.m_supportedEventChainGroups.Count == 0) || (this.m_supportedEventChainGroups.Contains(group)) )
        this.m_eventNotifyByType[group] = eventChain;
    }

    virtual protected void removeChainedHandler(string group, IEventChain<IEventChainArgs> eventChain) {
      // Closes the chain but leaves its dictionary entry in place, unlike
      // UninstallChainHandlerForGroup.
      if (this.m_eventNotifyByType.ContainsKey(group)) {
        this.m_eventNotifyByType[group].CloseOut(this);
      }
    }
    #endregion =================================
    #region IStateBasedActivities ===================
    /// <summary>
    /// Use this to change and set the objects state as you wish...lets build is optimally
    /// </summary>
    /// <param name="builder"></param>
    virtual protected void getChildState(StateBuilder builder, IReporter reporter, ICommContext context) {
      this.getChildState(builder, StateTypes.Storage, reporter, context);
    }

    /// <summary>
    /// Hook for containers to write their children between DoChildremBegin and DoChildrenEnd; the
    /// base class writes none.
    /// </summary>
    virtual protected void getChildState(StateBuilder builder, StateTypes type, IReporter reporter, ICommContext context) {
    }


    virtual protected void getChildStateXML(StateBuilder builder, List<object> dataItems, IReporter reporter, ICommContext context) {
    }

    virtual protected void getCommState(StateBuilder builder, IReporter reporter, ICommContext context) {
      this.getCommState(builder, StateTypes.Storage, reporter, context);
    }

    virtual protected void getCommState(StateBuilder builder, StateTypes type, IReporter reporter, ICommContext context) {
      // Writes each cached property as a string node. Null or empty values are skipped, so on
      // reload those properties keep whatever value the target already has.
      List<CBPair<string, object>> pairs = this.GetNamesAndValues(type);
      for (int i = 0; i < pairs.Count; i++) {
        CBPair<string, object> pair = pairs[i];
        string sval = StringUtilities.ConvertObjectToString(pair.Second);
        if (!string.IsNullOrEmpty(sval))
          builder.DoAddStringNode(pair.First, sval, context);
      }
    }


    virtual protected void getState(StateBuilder builder, IReporter reporter, ICommContext context) {
      this.getState(builder, StateTypes.Storage, reporter, context);
    }

    virtual protected void getState(StateBuilder builder, StateTypes type, IReporter reporter, ICommContext context) {
      // The order matters: the item wraps a local section of this object's properties and then a
      // children section, and the reader rebuilds the nesting from it.
      builder.DoItemBegin(context);
      builder.DoLocalBegin(context);
      this.getCommState(builder, type,reporter, context);
      builder.DoLocalEnd(context);
      builder.DoChildremBegin(context);
      this.getChildState(builder, type, reporter, context);
      builder.DoChildrenEnd(context);
      builder.DoItemEnd(context);
    }

    virtual protected Dictionary<string, object> getStateMap(StateBuilder builder, IReporter reporter, ICommContext context) {
      // Dictionary builders may still need their pending writes flushed; on-disk builders are
      // either written or read depending on which stream is open.
      if (builder.Status != StateBuilder.BuilderStatusType.Uninitialized) {
        if (builder.CurrentType == StateBuilder.BuilderType.InMemoryDictionary) {
          if (builder.Writer != null && builder.Writer.WriteState != System.Xml.WriteState.Closed) {
            this.writeState(builder, reporter, context);
          }

          return builder.GetStateAsDictionary(context);
        } else if (builder.CurrentType == StateBuilder.BuilderType.OnDiskSAX) {
          if (builder.Writer != null && 
              builder.Writer.WriteState != System.Xml.WriteState.Closed) {
            this.writeState(builder, reporter, context);
            return builder.GetStateAsDictionary(context);
          }
          else if (builder.Reader != null &&
              builder.Reader.ReadState != System.Xml.ReadState.Closed) {
            this.readState(builder, reporter, context);
            return builder.GetStateAsDictionary(context);
          }
        }
        // Any other case converts the state to a string and reloads it, so the reader below can
        // parse it from the start.
        string type;
        // Force to go back to string...so we can read the document...
        builder.GetStateAsString(out type, context);
        builder.SetCurrentStateFromString(ref type, this.CurrentContext.CurrentApplication.GetTemporaryDirectory(context), context);
      }

      // With no reader nothing can be parsed, and an empty map is returned.
      if (builder.Reader == null)
        return new Dictionary<string, object>();
      return this.readState(builder, reporter, context);
    }


    virtual protected void getStateXMLFromDictionary(StateBuilder builder, IReporter reporter, ICommContext context) {
      // A single "Comm" wrapper key is unwrapped first. "Comms" lists are passed to
      // getChildStateXML, and every other non-empty value becomes a string node; no local section
      // is written.
      Dictionary<string, object> state = builder.GetStateAsDictionary(context);
      if (((state.Count == 1) && (state.ContainsKey("Comm")))) {
        state = (Dictionary<string, object>)state["Comm"];
      }
      builder.DoItemBegin(context);
      foreach (var pair in state) {
        if (pair.Key == "Comms") {
          this.getChildStateXML(builder, (List<object>)pair.Value, reporter, context);
        } else {
          string sval = StringUtilities.ConvertObjectToString(pair.Value);
          if (!string.IsNullOrEmpty(sval))
            builder.DoAddStringNode(pair.Key, sval, context);
        }
      }
      builder.DoItemEnd(context);
    }

    virtual protected Dictionary<string, object> readState(StateBuilder builder, IReporter reporter, ICommContext context) {
      // A recursive-descent parse. Empty elements map to an empty string, "Comm" becomes a nested
      // map, "Comms" a list, and other elements their text. An end tag of "Comm" or "Comms"
      // returns the map built so far.
      System.Xml.XmlReader reader = builder.Reader;
      Dictionary<string, object> map = new Dictionary<string, object>();
      while (reader.Read()) {
        if (reader.IsStartElement()) {
          if (reader.IsEmptyElement) map[reader.Name] = string.Empty;
          else if (reader.Name == "Comm") {
            map["Comm"] = this.readState(builder, reporter, context);
          }
          else if (reader.Name == "Comms") {
            map["Comms"] = this.readStateList(builder, reporter, context);
          }
          else {
            // Moves past the start tag. IsStartElement is called for its move-to-content effect,
            // and ReadString then takes the text content.
            string name = reader.Name;
            reader.Read();
            reader.IsStartElement();
            map[name] = reader.ReadString();
          }
        } else {
          if (reader.Name == "Comm") 
            return map;
          else if (reader.Name == "Comms") 
            return map; 
        }
      }
      // Reached only at the end of the stream; the completed map is stored back into the builder.
      builder.SetCurrentStateFromDictionary(map, context);
      return map; 
    }

    virtual protected List<object> readStateList(StateBuilder builder, IReporter reporter, ICommContext context) {
      // Each non-empty "Comm" element becomes one map. Nested "Comms" lists are flattened into
      // this list, and any other element throws.
      System.Xml.XmlReader reader = builder.Reader;
      List<object> list = new List<object>();
      while (reader.Read()) {
        if (reader.IsStartElement()) {
          if (!reader.IsEmptyElement) {
            if (reader.Name == "Comm") {
              list.Add(this.readState(builder, reporter, context));
            }
            else if (reader.Name == "Comms") { 
              reader.Read();
              list.AddRange(this.readStateList(builder, reporter, context));
            }
            else
              throw new Exception("Unexpected XML Element in COMM System: " + reader.Name);
          }
        } else {
          if (reader.Name == "Comms") 
              return list;
        }
      }
      return list; 
    }

    virtual protected void setChildStateMaps(StateBuilder builder, List<object> children, IReporter reporter, ICommContext context) {
    }

    /// <summary>
    /// A dictionary builder that is still writing already holds the map and is applied directly.
    /// Otherwise the state is parsed into a map first and applied through a fresh builder.
    /// </summary>
    virtual protected void setState(StateBuilder builder, IReporter reporter, ICommContext context) {
      // they are all eager writers to an in memory...no need to read...just set!!
      if ((builder.CurrentType == StateBuilder.BuilderType.InMemoryDictionary) &&
          (builder.Status == StateBuilder.BuilderStatusType.Writing)) {
        this.setStateMap(builder, builder.GetStateAsDictionary(context), reporter, context);
      }
      else {
        Dictionary<string, object> map = this.getStateMap(builder, reporter, context); 
        StateBuilder freshBuilder = new StateBuilder();
        freshBuilder.SetCurrentStateFromDictionary(new Dictionary<string, object>(), context);
        this.setStateMap(freshBuilder, map, reporter, context);
      }
    }

    virtual protected void setStateMap(StateBuilder builder, Dictionary<string, object> stateMap, IReporter reporter, ICommContext context) {
      // A lone "Comm" wrapper is unwrapped recursively until the real property map is reached.
      if (((stateMap.Count == 1) && (stateMap.ContainsKey("Comm")))) {
        this.setStateMap(builder, (Dictionary<string, object>)stateMap["Comm"], reporter, context);
      }
      else {
        // The map applies only when its Name equals this Name, is empty, or this object has no
        // name; a map named "Pump2" is ignored by an object named "Pump1". A map without a Name
        // key is ignored.
        if ((stateMap.ContainsKey("Name")) &&
            (((string)stateMap["Name"] == this.Name) || ((((string)stateMap["Name"]).Length == 0)) || (this.Name == null))) {

          // Only Storage names are applied, in cache order. Name itself is among them, so it
          // passes through the Name setter with its sanitizing.
          var names = this.GetNames();
          foreach (string name in names) {
            if (stateMap.ContainsKey(name)) {
              PropertyInfo prop = PropertyLookup.GetPropertyCached(this.GetType(), name);
              if ((prop != null) && prop.CanWrite && (prop.PropertyType != null))
                this.setPropertyValue(prop, stateMap[name]);
            }
          }
        }
      }
    }

    virtual protected void writeState(StateBuilder builder, IReporter reporter, ICommContext context) {
      // Only the dictionary's keys are used, sorted with the default string comparer so the output
      // order is stable. Property values are read live from this object, not from the dictionary.
      Dictionary<string, object> state = builder.GetStateAsDictionary(context); 
      // Do the sort locally...don't rely on the other systems...
      List<string> keys = new List<string>();
      foreach (var pair in state) {
        keys.Add(pair.Key);
      }
      keys.Sort();

      foreach (string key in keys) {
        if (key == "Comms") {
          builder.DoContainerBegin(context);
          this.writeState(builder, reporter, context);
          builder.DoContainerEnd(context);
        }
        else if (key == "Comm") {
      
          builder.DoItemBegin(context);
          this.writeState(builder, reporter, context);
          builder.DoItemEnd(context);
        }
        else {
          object  val = this.GetProperty(key);
          if (val != null) {
            string sval = StringUtilities.ConvertObjectToString(val);
            if (!string.IsNullOrEmpty(sval))
              builder.DoAddStringNode(key, sval, context);
          }
        }
      }
    }
    #endregion ===================================

    #region Reflect ================
    [LaunchableMethod("Reflect")]
    virtual public List<CBPair<System.Type, string>> GetAvailableMethodArgs(string methodName) {
      // Argument and method discovery is delegated to CommFactory's reflection over this instance.
      return CommFactory.GetAvailableMethodArgsForComm(this, methodName);
    }

    [LaunchableMethod("Reflect")]
    virtual public Dictionary<string, List<string>> GetAvailableMethods(string group) {
      return CommFactory.GetAvailableMethodsForComm(this);
    }

    virtual public Dictionary<string, List<string>> GetAvailableMethods() {
      return this.GetAvailableMethods("");
    }

    virtual public object GetPropertyOrAtomValue(string name) {
      return this.GetPropertyOrAtomValue(name, false);
    }

    virtual public object GetPropertyOrAtomValue(string name, bool asString) {
      Type type; IAtomComm atom;
      return this.GetPropertyOrAtomValue(name, asString, out type, out atom);
    }

    /// <summary>
    /// The base class has no atoms, so atom is always null and the type comes from the property's
    /// declared type.
    /// </summary>
    virtual public object GetPropertyOrAtomValue(string name, bool asString, out Type type, out IAtomComm atom) {
      atom = null;
      if (asString) {
        type = this.GetPropertyType(name);
        return StringUtilities.ConvertObjectToString(this.GetProperty(name));
      }
      else {
        type = this.GetPropertyType(name);
        return this.GetProperty(name);
      }
    }

    [LaunchableMethod("Base")]
    virtual public string GetValuesString(string names, ICommContext context) {
      List<string> vals = new List<string>();
      var list = StringUtilities.SplitByComma(names);
      foreach(string name in list) {
        // Each comma-separated name is read through GetProperty and joined back with commas.
        vals.Add(this.GetProperty(name).ToString());
      }
      return StringUtilities.JoinByComma(vals);
    }

    virtual public bool IsPropertyAnAtom(string name) {
      return false;
    }

    [LaunchableMethod("Base")]
    virtual public void SetPropertyOrAtomValue(string name, object value) {
      // Writes only when CanUpdateProperty allows it; containers with atoms override this method.
      if (this.CanUpdateProperty(name))
        this.SetProperty(name, value);
    }
    #endregion
    #endregion
    #endregion
    #endregion
    #endregion
    #region Protected Methods ==========================================
    #region Activities =========================
    virtual protected void closeOut(ICommContext context) {
      // Default shutdown step, called by CloseOut after IsClosingOut has been set.
      this.RemoveFromParent();
    }

    virtual protected List<string> getComparableProperties() {
      return new List<string>();
    }

    virtual protected string getFieldNameFromProper(string properName) {
      // Searches fields by full proper name and caches only those hits; a short-name hit is
      // returned without caching. When nothing matches, the final lookup throws
      // KeyNotFoundException.
      if (!m_properNames.ContainsKey(properName)) {
        // Search by propers
        var packets = this.GetAllFieldsAndType();
        foreach(var packet in packets) {
          if (packet.ProperName == properName) { 
            m_properNames[properName] = packet.FieldName;
            break;
          }
          else if (packet.ProperNameShort == properName) 
            return packet.FieldName;
        }

      }
      return m_properNames[properName];
    }

    virtual protected string getProperFromFieldName(string fieldName) {
      return StringUtilities.GetProperName(fieldName);
    }

    virtual protected void invokePropertyChange(string name, object oldValue, object newValue) {
      // The local hook runs before external subscribers, so a subclass can update dependent state
      // before listeners react.
      if (oldValue != newValue) {
        this.onLocalPropertyChange(name, oldValue, newValue);
        if (this.PropertyChange != null)
          this.PropertyChange(this, name, oldValue, newValue);
      }
    }

    virtual protected void onLocalPropertyChange(string name, object oldValue, object newValue) {
    }

    virtual protected void setPropertyValue(PropertyInfo info, object value) {
      if (!this.CanUpdateProperty(info.Name)) return;
      Type type = info.PropertyType;
      try {
        // A string target gets value cast with as, so non-strings become null. A string value for
        // another type is converted by StringUtilities. Any other value is assigned as is.
        if (type == typeof(string))
          info.SetValue(this, value as string, null);
        else if (value is string)
          info.SetValue(this, StringUtilities.ConvertStringToObject(value as string, type), null);
        else {
          // A float NaN is not assigned and is reported as a warning instead.
          if (!((value is float) && float.IsNaN((float)value )) || ((value is double) && double.IsNaN((double)value)))           
            info.SetValue(this, value, null);
          else 
            this.CurrentContext.CurrentApplication.GetMessageLibrary().AddWarning("Set Property Failed",
               string.Format("{0}, property: {1}, type: {2}, value: {3}", this.ToString(), info.Name, type.Name, value),
               this.CurrentContext);
        }
      }
      catch (Exception e) {
        // Reflection or conversion failures are logged as warnings with a stack trace and not
        // rethrown, so a bad value leaves the property unchanged.
        this.CurrentContext.CurrentApplication.GetMessageLibrary().AddWarning("Set Property Failed",
            string.Format("{0}, property: {1}, type: {2}, value: {3}\nError: {4}\n{5}\nFrame:{6}", 
              this.ToString(), info.Name, type.Name, value, e.Message, e.ToString(), EnvironmentUtilities.GetStackTrace(this)),
            this.CurrentContext);
      }
    }

    /// <summary>
    /// Holds the lock while scanning every public property. The first StateProperty attribute
    /// decides the StateTypes key. A repeated property name under the same key keeps one list
    /// entry, and its field type is updated.
    /// </summary>
    private void updatePropertyCache() {
      string fullType = this.GetType().FullName;
      if (m_propTypes.ContainsKey(fullType) || m_propNames.ContainsKey(fullType)) 
        return;
      
      lock (m_lock) {
        m_propNames[fullType] = new Dictionary<StateTypes, List<string>>();
        m_propTypes[fullType] = new Dictionary<StateTypes, Dictionary<string, FieldTypes>>(); 
        PropertyInfo[] props = this.GetType().GetProperties();
        foreach (PropertyInfo info in props) {
          // Called with inherit set to false, so an override must carry its own StateProperty
          // attribute to be cached.
          StatePropertyAttribute[] attributes = info.GetCustomAttributes(typeof(StatePropertyAttribute), false) as StatePropertyAttribute[];
          if (attributes.Length > 0) {
            StateTypes stype = attributes[0].StateType;
            if (!m_propNames[fullType].ContainsKey(stype)) {
              m_propTypes[fullType][stype] = new Dictionary<string, FieldTypes>();
              m_propNames[fullType][stype] = new List<string>();
            }
            if (!m_propTypes[fullType][stype].ContainsKey(info.Name) && !m_propNames[fullType][stype].Contains(info.Name)) {
              m_propTypes[fullType][stype].Add(info.Name, attributes[0].FieldType);
              m_propNames[fullType][stype].Add(info.Name);
            }
            else {
              m_propTypes[fullType][stype][info.Name] = attributes[0].FieldType;
            }
          }
        }
      }
    }
    #endregion ======================================
    #region Graphics Version ============================
    [LaunchableMethod("Debug")]
    virtual public string GetDebugTreeDisplay(Dictionary<string, object> data, ICommContext context) {
      // data must contain "FullValue" as a bool to get "Name [Type]"; otherwise only Name is
      // shown.
      if ((data.ContainsKey("FullValue")) && ((bool)data["FullValue"]))
          return this.ToString();
      return this.Name;
    }

    [LaunchableMethod("Property Grouping")]
    virtual public List<string> GetPropertiesInGroup(string group, ICommContext context) {
      // An unknown group yields a new empty list, while a known group returns the stored list
      // itself.
      if (this.m_propertiesInGroup.ContainsKey(group))
        return this.m_propertiesInGroup[group];
      return new List<string>();
    }

    [LaunchableMethod("Property Grouping")]
    virtual public List<string> GetPropertyGroups(ICommContext context) {
      return this.m_propertyGroups;
    }

    virtual public Dictionary<string, object> QueryForInfo(Dictionary<string, object> data, ICommContext context) {
      // Reports only the display name, built under the same FullValue rule as GetDebugTreeDisplay.
      return new Dictionary<string, object>() {{ "Name", this.GetDebugTreeDisplay(data, context) }};
    }

    [LaunchableMethod("Base")]
    virtual public void VirtualRemoveFromParent(string data, ICommContext context) {
      this.RemoveFromParent();
    }
    #endregion =====================================
    #region Naming ============================
    virtual protected string getBaseName() {
      // Sanitizes Type, which falls back to the class name, so child names default to the class
      // name with "/" and "," replaced.
      return this.getSanitizedName(this.Type);
    }

    virtual protected string getCommonName() {
      return this.getBaseName();
    }

    virtual protected string getSanitizedName(string data) {
      // Slashes and commas become underscores, since "/" separates path segments in
      // GetCurrentNamePath and "," separates values in the comma lists used here. An empty result
      // falls back to the common name.
      string ret = (!string.IsNullOrEmpty(data) ? data.Replace("/", "_").Replace(",", "_") : String.Empty);
      if (string.IsNullOrEmpty(ret))
        ret = this.getCommonName();
      return ret;
    }
    #endregion

    #region IConverter ============
    public virtual void PostMergeProperties(ICommBase from, MergeTypes mergeType, ICommContext context) { }
    #endregion

    public virtual void RaiseException(Exception exception) {
      // Forwards to the application's message library; the exception is not rethrown.
      if (this.CurrentContext != null) {
        this.CurrentContext.CurrentApplication.GetMessageLibrary().AddException(exception, this.CurrentContext);
      }
    }

    [LaunchableMethod("Base")]
    public virtual string Tf(string fieldname, ICommContext context) {
      // Frame 1 is the caller, so the lookup is keyed by the caller's file, method and line.
      // Without debug symbols the file name is null and the line is 0.
      System.Diagnostics.StackFrame sf = new System.Diagnostics.StackFrame(1, true);
      string fileName = Path.GetFileName(sf.GetFileName());
      int lineNumber = sf.GetFileLineNumber();
      string functionName = sf.GetMethod().Name;
      IDataSystem dataSystem = context.CurrentApplication.GetDataSystem(context);
      string locale = context.CurrentMainApplication.CurrentLocale;
      return dataSystem.GetLocalizationItem(fieldname, true,
                                                  this.GetCurrentNamePath(),
                                                  fileName,
                                                  functionName,
                                                  lineNumber,
                                                  locale,
                                                  context);
    }

    [LaunchableMethod("Base")]
    public virtual string Tr(string text, ICommContext context) {
      // Same caller-frame capture as Tf, but the text is passed as is to the data system's
      // overload without the flag argument.
      System.Diagnostics.StackFrame sf = new System.Diagnostics.StackFrame(1, true);
      string fileName =  Path.GetFileName(sf.GetFileName());
      int lineNumber = sf.GetFileLineNumber();
      string functionName = sf.GetMethod().Name;
      IDataSystem dataSystem = context.CurrentApplication.GetDataSystem(context);
      string locale = context.CurrentMainApplication.CurrentLocale;
      return dataSystem.GetLocalizationItem(text, 
                                                   this.GetCurrentNamePath(),
                                                   fileName,
                                                   functionName,
                                                   lineNumber,
                                                   locale,
                                                   context);
    }

    /// <summary>
    /// Returns a brief HTML summary of the object's status.
    /// </summary>
    [LaunchableMethod("Summary")]
    public virtual string ToHTMLQuickSummary(ICommContext context) {
      // Both flags ask GetStatusInformation for a short HTML form; with the base implementation
      // the result is empty.
      Dictionary<string, object> info = new Dictionary<string, object>();
      info["BriefSummary"] = true;
      info["HTML"] = true;
      return this.GetStatusInformation(info, context).ToString();
    }

    /// <summary>
    /// Subclasses list properties that CanMergeProperty must skip; the base list is empty.
    /// </summary>
    protected virtual List<string> getNotCopiableProperties() {
      return new List<string>();
    }
    #endregion
  }
}
