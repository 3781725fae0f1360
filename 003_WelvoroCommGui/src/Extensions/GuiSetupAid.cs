using System;
using System.Collections.Generic;
using System.ComponentModel;

using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.Singletons;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Utils;

namespace Welvoro.Comm.Gui.Extensions
{
  /// <summary>
  /// A gui setup aid.
  /// </summary>
  public class GuiSetupAid : CommandBase, IGuiSetupAid
  {
    #region Members

    /* Member definitions */
    /// <summary>
    /// A flag to block the handling of events
    /// </summary>
    protected bool m_blockHandleEvents = false;

    /// <summary>
    /// A flag to determine if the data objects in the aid are synched to their source data object
    /// </summary>
    protected bool m_isSynching = false;

    /// <summary>
    /// Path to the file that contains the view definition
    /// </summary>
    protected string m_viewPath;

    /// <summary>
    /// The status of this editor group
    /// </summary>
    protected GuiSetupStatus m_status = GuiSetupStatus.Uninitialized;

    /// <summary>
    /// The data transformer mapping paths to transforms
    /// </summary>
    protected Dictionary<string, IDataTransformerComm> m_transforms;

    /// <summary>
    /// The known status for data elements
    /// </summary>
    protected Dictionary<string, GuiSetupDataStatus> m_statusCache;

    /// <summary>
    /// The label map
    /// </summary>
    protected Dictionary<string, string> m_labelMap;

    /// <summary>
    /// The list of view specs for this view
    /// </summary>
    protected Dictionary<string, IViewSpec> m_viewSpecCache;

    /// <summary>
    /// The cache of container view specs
    /// </summary>
    protected Dictionary<string, IViewSpec> m_containerViewSpecCache;

    /// <summary>
    /// The view selection paths
    /// </summary>
    protected Dictionary<IViewSpec, string> m_viewSelectionPaths;

    /// <summary>
    /// A flag to tell the script engine that the scripts cannot be run at this
    /// time, and to process the event again later.
    /// </summary>
    protected bool m_scriptsRequestRefresh = false;

    /// <summary>
    /// A flag to tell the script engine that the script engine must apply its 
    /// changes to the source data while refreshing
    /// </summary>
    protected bool m_scriptsRequestApply = false;

    /// <summary>
    /// A flag to tell the script engine that the scripts cannot be run at this
    /// a flag used to tell the script engine to refresh on the copy
    /// </summary>
    protected bool m_scriptsRequestRefreshFromCopy = false;

    /// <summary>
    /// A flag to tell the script engine that the script engine must apply its 
    /// changes to the source data while refreshing
    /// </summary>
    protected bool m_scriptsRequestApplyToCopy = false;

    /// <summary>
    /// A flag to let script know it should not run in response to an event
    /// </summary>
    protected bool m_skipScriptRun = false;

    /// <summary>
    /// A flag to tell the engine to update the layout if the script engine changed it
    /// </summary>
    protected bool m_layoutHasChanged = false;

    /// <summary>
    /// The discontinue event processing
    /// </summary>
    protected bool m_discontinueEventProcessing = false;

    /// <summary>
    /// Holds data for the virtual data handler
    /// </summary>
    private IVirtualDataHandlerComm m_virtualData;

    /// <summary>
    /// A flag to indicate whether the user has suspended all gui updates
    /// adding/removing gui elements and/or redrawing. Primarily during batch
    /// updates.
    /// </summary>
    private bool m_isGuiSuspended = false;

    /// <summary>
    /// A flag set to true while refreshing the GUI so we don't interrupt the
    /// refresh cycle.
    /// </summary>
    private bool m_isRefreshingGui = false;

    /// <summary>
    /// The new reference id if the user changed which library entry we're referencing
    /// </summary>
    protected string m_newReferenceId;
    #endregion

    #region Properties

    /* Define class properties */

    /// <summary>
    /// The path of the view spec for this aid
    /// </summary>
    [StateProperty(FieldTypes.Text)]
    [Category("GuiSetupAid"), Description("The path of the associated data.")]
    public string ViewSpec
    {
      get
      {
        return m_viewPath;
      }
      set
      {
        m_viewPath = value;
      }
    }

    /// <summary>
    /// Whether or not the data has been initialized
    /// </summary>
    [StateProperty(FieldTypes.Integer)]
    [Category("GuiSetupAid"), Description("The path of the associated data.")]
    public GuiSetupStatus Status
    {
      get
      {
        return m_status;
      }
      set
      {
        m_status = value;
      }
    }

    /// <summary>
    /// This holds the label map for the view
    /// </summary>
    [StateProperty(FieldTypes.Text)]
    [Category("GuiSetupAid"), Description("The path of the associated data.")]
    public virtual string LabelData
    {
      get
      {
        // Flattened as key,label pairs; keys or labels containing commas would break the round
        // trip through the setter.
        List<string> strList = new List<string>();
        foreach (string key in m_labelMap.Keys)
        {
          strList.Add(key);
          strList.Add(m_labelMap[key]);
        }
        return StringUtilities.JoinByComma(strList);
      }
      set
      {
        // Clearing first means the new string fully replaces the map rather than merging into it.
        m_labelMap.Clear();
        List<string> strList = StringUtilities.SplitByComma(value);
        // The string holds alternating key and label entries, e.g. "a,A,b,B" gives a->A and b->B;
        // an odd count makes the last key read past the end.
        for (int i = 0; i < strList.Count; i += 2)
        {
          m_labelMap[strList[i]] = strList[i + 1];
        }
      }
    }

    /// <summary>
    /// Gets the label map.
    /// </summary>
    /// <value>
    /// The label map.
    /// </value>
    public virtual Dictionary<string, string> LabelMap
    {
      get
      {
        return m_labelMap;
      }
      set
      {
        m_labelMap = value;
      }
    }

    /// <summary>
    /// Gets the dependencies.
    /// </summary>
    /// <value>
    /// The dependencies.
    /// </value>
    public IContainerComm Dependencies
    {
      get
      {
        if (!Contains("Dependencies"))
        {
          Add("Dependencies", new Containers.SimpleContainerComm());
        }
        return (IContainerComm)this["Dependencies"];
      }
    }

    /// <summary>
    /// Gets the gui groups.
    /// </summary>
    /// <value>
    /// The gui groups.
    /// </value>
    public IContainerComm GuiGroups
    {
      get
      {
        if (!Contains("GuiGroups"))
        {
          Add("GuiGroups", new Containers.SimpleContainerComm());
        }
        return (IContainerComm)this["GuiGroups"];
      }
    }

    /// <summary>
    /// Gets the log.
    /// </summary>
    /// <value>
    /// The log.
    /// </value>
    public IContainerComm Log
    {
      get
      {
        if (!Contains("Log"))
        {
        	Add("Log", new Containers.SimpleContainerComm());
        }
        return (IContainerComm)this["Log"];
      }
    }

    /// <summary>
    /// Getst the common objects
    /// </summary>
	  public IContainerComm Common
	  {
		  get
		  {
			  if (!Contains("Common"))
			  {
				  Add("Common", new Containers.SimpleContainerComm());
			  }
			  return (IContainerComm)this["Common"];
		  }
	  }

    /// <summary>
    /// Gets or sets a value indicating whether [script requests refresh].
    /// </summary>
    /// <value>
    /// <c>true</c> if [script requests refresh]; otherwise, <c>false</c>.
    /// </value>
    public bool ScriptRequestsRefresh
    {
      get
      {
        return m_scriptsRequestRefresh;
      }
      set
      {
        m_scriptsRequestRefresh = value;
      }
    }

    /// <summary>
    /// Gets or sets a value indicating whether [script requests apply].
    /// </summary>
    /// <value>
    /// <c>true</c> if [script requests apply]; otherwise, <c>false</c>.
    /// </value>
    public bool ScriptRequestsApply
    {
      get
      {
        return m_scriptsRequestApply;
      }
      set
      {
        m_scriptsRequestApply = value;
      }
    }

    /// <summary>
    /// Gets or sets a value indicating whether [script requests refresh from copy].
    /// </summary>
    /// <value>
    ///   <c>true</c> if [script requests refresh from copy]; otherwise, <c>false</c>.
    /// </value>
    public bool ScriptRequestsRefreshFromCopy
    {
      get
      {
        return m_scriptsRequestRefreshFromCopy;
      }

      set
      {
        m_scriptsRequestRefreshFromCopy = value;
      }
    }

    /// <summary>
    /// Gets or sets a value indicating whether [script requests apply to copy].
    /// </summary>
    /// <value>
    ///   <c>true</c> if [script requests apply to copy]; otherwise, <c>false</c>.
    /// </value>
    public bool ScriptRequestsApplyToCopy
    {
      get
      {
        return m_scriptsRequestApplyToCopy;
      }

      set
      {
        m_scriptsRequestApplyToCopy = value;
      }
    }

    /// <summary>
    /// Gets or sets a value indicating whether [skip script run].
    /// </summary>
    /// <value>
    /// <c>true</c> if [skip script run]; otherwise, <c>false</c>.
    /// </value>
    public bool SkipScriptRun
    {
      get
      {
        return m_skipScriptRun;
      }
      set
      {
        m_skipScriptRun = value;
      }
    }

    /// <summary>
    /// Gets or sets a value indicating whether [discontinue event processing].
    /// </summary>
    /// <value>
    /// <c>true</c> if [discontinue event processing]; otherwise, <c>false</c>.
    /// </value>
    public bool DiscontinueEventProcessing
    {
      get
      {
        return m_discontinueEventProcessing;
      }
      set
      {
        m_discontinueEventProcessing = value;
      }
    }

    /// <summary>
    /// Gets or sets a value indicating whether [layout has changed].
    /// </summary>
    /// <value>
    /// <c>true</c> if [layout has changed]; otherwise, <c>false</c>.
    /// </value>
    public bool LayoutHasChanged
    {
      get
      {
        return m_layoutHasChanged;
      }
      set
      {
        m_layoutHasChanged = value;
      }
    }
    #endregion

    /// <summary>
    /// Constructor
    /// </summary>
    public GuiSetupAid() : base()
    {
      m_transforms = new Dictionary<string, IDataTransformerComm>();
      m_statusCache = new Dictionary<string, GuiSetupDataStatus>();
      m_labelMap = new Dictionary<string, string>();
      m_viewSpecCache = new Dictionary<string, IViewSpec>();
      m_containerViewSpecCache = new Dictionary<string, IViewSpec>();
      m_viewSelectionPaths = new Dictionary<IViewSpec, string>();
    }

    /// <summary>
    /// Sets the if can handle events.
    /// </summary>
    /// <param name="handleEvents">if set to <c>true</c> [handle events].</param>
    public void SetCanHandleEvents(bool handleEvents)
    {
      m_blockHandleEvents = !handleEvents;
    }

    /// <summary>
    /// Gets if can handle events.
    /// </summary>
    /// <returns>
    /// True if it can, false if it cannot.
    /// </returns>
    public bool GetCanHandleEvents()
    {
      return !m_blockHandleEvents;
    }

    string m_originalPath = String.Empty;

    /// <summary>
    /// Determines whether this instance [can add object] the specified item comm.
    /// </summary>
    /// <param name="itemComm">The item comm.</param>
    /// <returns></returns>
    public override bool CanAddObject(ICommBase itemComm)
    {
		  // Only containers can be added as children.
		  if (itemComm is IContainerComm)
		  {
			  return true;
		  }

		  return false;
    }

    /// <summary>
    /// Gets the view spec.
    /// </summary>
    /// <param name="context">The context.</param>
    /// <returns></returns>
    public virtual IViewSpec GetViewSpec(ICommContext context)
    {
      return FindObject<IViewSpec>(ViewSpec, context);
    }

    /// <summary>
    /// Gets the data handler.
    /// </summary>
    /// <param name="context">The context.</param>
    /// <returns></returns>
    public virtual IVirtualDataHandlerComm GetDataHandler(ICommContext context)
    {
      
      // The handler is looked up once and then kept; a later change of DataPath does not reload
      // it.
      if (m_virtualData == null)
      {
        m_virtualData = FindObject<IVirtualDataHandlerComm>(DataPath, context);
      }

      // A missing handler raises with the view's label, and the null is returned if raising does
      // not throw.
      if (m_virtualData == null)
      {
        RaiseException(new Exception("Error getting data handler for editor. " + GetViewSpec(context).Label));
      };

      return m_virtualData;
    }

    //Default Objects

    /// <summary>
    /// Determines whether this instance is new object.
    /// </summary>
    /// <returns>
    /// 	<c>true</c> if this instance is new object; otherwise, <c>false</c>.
    /// </returns>
    public virtual bool IsNewObject()
    {
      // A stored original path marks the edited document as a replacement created by
      // CreateAndAddNewObject.
      return (!String.IsNullOrEmpty(m_originalPath));
    }

    /// <summary>
    /// Sets as not new.
    /// </summary>
    public virtual void SetAsNotNew()
    {
      m_originalPath = String.Empty;
    }

    /// <summary>
    /// Gets the original object.
    /// </summary>
    /// <returns></returns>
    public virtual IDocumentComm GetOriginalObject(ICommContext context)
    {
      IDocumentComm retObj = null;

      string original = String.Empty;

      // For a replaced object the original document is found through the stored path, otherwise
      // through the view's current data path.
      ICommBase itemComm = PathComm.FindObject(IsNewObject() ? m_originalPath : GetViewSpec(context).DataPath, context);
      if (itemComm is IDocumentComm)
      {
        retObj = (IDocumentComm)itemComm;
      }

      return retObj;
    }

    /// <summary>
    /// Creates the and add new object.
    /// </summary>
    /// <param name="type">The type.</param>
    /// <param name="props">The properties.</param>
    /// <param name="copyPropertiesOver">Whether to copy properties over from the original.</param>
    /// <param name="context">The context.</param>
    /// <returns></returns>
    public virtual IDocumentComm CreateAndAddNewObject(string type, Dictionary<string, string> props, List<string> copyPropertiesOver, ICommContext context)
    {
      DefaultsStateApplier defaultApplier =
        (DefaultsStateApplier)((IStateApplierSpecSystem)CurrentContext.CurrentApplication["StateAppliers"])["Defaults"];

      //Get the fully-qualified type name
      string fullType = DefaultsStateApplier.GetFullTypeFromId(type);
      
      //Get the default
      IDocumentComm defaultObject = (IDocumentComm)defaultApplier.GetDefaultObject(fullType, props);

      //Move an object from the source data to a new location
      IVirtualDataHandlerComm virtualData = GetDataHandler(context);

      IViewSpec viewSpec = GetViewSpec(context);

      IContainerComm virtCopy = virtualData.DataCopy;

      IDocumentComm front = (IDocumentComm)virtCopy[0];

      //Fixup some stuff in the default object from source
      foreach (string propertyName in copyPropertiesOver)
      {
        // Listed properties are carried from the current front document so the new default keeps
        // them.
        defaultObject.SetPropertyOrAtomValue(propertyName, front.GetPropertyOrAtomValue(propertyName));
      }

      // The old front document is parked in temporary storage before the new default takes slot 0
      // of the copy.
      AddToTemp(front, context);

      virtCopy.Add(defaultObject, 0);
      // The original path is stored only on the first replacement, so repeated replacements still
      // point back to the first source.
      if (!IsNewObject())
      {
        //We're replacing and object.  Store the source path and move this one to the temporary store.
        m_originalPath = viewSpec.DataPath;

      }
      // The view and the data handler are both repointed to the new object's GUID so later lookups
      // resolve to it.
      viewSpec.DataPath = defaultObject.GUID;

      //Set the label to be the name
      viewSpec.Label = defaultObject.Name;
      viewSpec.ControlProxy.Refresh();

      //Update the data guid
      virtualData.DataPath = defaultObject.GUID;

      return defaultObject;
    }

    /// <summary>
    /// Initializes the analyzer.
    /// </summary>
    /// <param name="analyzer">The analyzer.</param>
    /// <param name="parent">The parent.</param>
    /// <param name="context">The context.</param>
    public virtual void InitializeAnalyzer(Gui.ViewSpecs.EditorAnalyzerViewSpec analyzer, IViewSpec parent, ICommContext context)
    {
      // The analyzer is only attached in GUI debug mode.
      if (((IPreferencesComm)context.CurrentMainApplication["Preferences"]).GetPreferenceAsBool("Debug", "GUI Debug Mode", context))
      {
        parent.Add(analyzer);
        IVirtualDataHandlerComm virtualData = GetDataHandler(context);
        IViewSpec viewSpec = GetViewSpec(context);
        IDocumentComm front = (IDocumentComm)virtualData.DataCopy[0];

        analyzer.DataPath = GUID;

        //Add the view to the cache
        UpdateContainerViewSpec(analyzer, context);
      }
    }

    /// <summary>
    /// Ensures that the units on the object match the preferred default units
    /// </summary>
    /// <param name="item">The item to update</param>
    /// <param name="context">The current context</param>
    public virtual void UpdateDataItems(ICommBase item, ICommContext context)
    {

      // Containers are walked recursively, so every nested double with a quantity is updated.
      if (item is IContainerComm)
      {
        IContainerComm cont = (IContainerComm)item;
        foreach (ICommBase child in cont)
        {
          UpdateDataItems(child, context);
        }
        return;
      }

      if (!(item is DoubleComm))
      {
        return;
      }

      DoubleComm dbl = (DoubleComm)item;

      // Doubles without a quantity have no unit family and are left as is.
      if (String.IsNullOrEmpty(dbl.Quantity))
      {
        return;
      }

      IPreferencesComm prefs = (IPreferencesComm)context.CurrentMainApplication["Preferences"];
      if (prefs != null)
      {
        // Units are forced only when the preference exists and is true.
        if (prefs.HasPreference("General/Units", "Force Default Units", context))
        {
          if (prefs.GetPreferenceAsBool("General/Units", "Force Default Units", context))
          {
            string preferredUnits = context.CurrentMainApplication.GetPreferredUnitsForQuantity(dbl.Quantity, context);
            if (dbl.PreferredUnits != preferredUnits)
            {
              dbl.PreferredUnits = preferredUnits;
            }
          }
        }
      }
    }

    /// <summary>
    /// Checks whether the specified data item has it in the virtual data store
    /// </summary>
    /// <param name="name">The name of the data comm</param>
    /// <param name="context">The current context</param>
    /// <returns>true if the name is in the store</returns>
    public virtual bool HasTemp(string name, ICommContext context)
    {
      return GetDataHandler(context).Temporary.Contains(name);
    }

    /// <summary>
    /// Adds an ICommBase object to the virtual data store and ensures that it is 
    /// using the preferred units.
    /// </summary>
    /// <param name="comm">The data comm</param>
    /// <param name="context">The current context</param>
    public virtual void AddToTemp(ICommBase comm, ICommContext context)
    {
      GetDataHandler(context).AddToTemp(comm, true, context);
      UpdateDataItems(comm, context);
    }

    /// <summary>
    /// Gets the data item as a template
    /// </summary>
    /// <param name="name">The name of the data item</param>
    /// <param name="context">The current context</param>
    public virtual ICommBase GetFromTemp(string name, ICommContext context)
    {
      IVirtualDataHandlerComm virtData = GetDataHandler(context);
      // An exact name match in temporary storage wins over a path search; null means neither found
      // it.
      if(virtData.Temporary.Contains(name))
      {
        return virtData.Temporary[name];
      }
      
      //Try to find it by path
      ICommBase fromPath = virtData.Temporary.FindObject<ICommBase>(name, context);
      if (fromPath != null)
      {
        return fromPath;
      }

      return null;
    }

    /// <summary>
    /// Adds to the label map
    /// </summary>
    /// <param name="name"></param>
    /// <param name="label"></param>
    public virtual void AddLabel(string name, string label)
    {
      m_labelMap[name] = label;
    }

    /// <summary>
    /// Sets a label in the label dictionary
    /// </summary>
    public virtual void SetLabel(string name, string label)
    {
      AddLabel(name, label);
    }

    /// <summary>
    /// Gets a label from the label dictionary
    /// </summary>
    public virtual CBPair<bool, string> GetLabel(string name)
    {
      // When no label exists, First is false and Second holds the name itself, so callers can fall
      // back to the raw name.
      CBPair<bool, string> retVal = new CBPair<bool, string>(false, name);
      if (m_labelMap.ContainsKey(name))
      {
        retVal.First = true;
        retVal.Second = m_labelMap[name];
      }
      return retVal;
    }

    /// <summary>
    /// Initializes the specified context.
    /// </summary>
    /// <param name="context">The context.</param>
    public virtual void Initialize(ICommContext context)
    {
      IVirtualDataHandlerComm virtData = GetDataHandler(context);
      IViewSpec viewSpec = GetViewSpec(context);
      // The aid registers as an event handler on the view, and on its spec system cache when one
      // exists.
      viewSpec.AddEventHandler(this);

      if (viewSpec.SpecSystem != null)
      {
        viewSpec.SpecSystem.AddEventHandlerToCache(this);
      }

      // The handler is initialized before the transforms are read, since the transform list comes
      // from it.
      virtData.Initialize(context);

      //Build the transform list
      m_transforms.Clear();
      List<IDataTransformerComm> transforms = virtData.Transforms.GetCommChildren<IDataTransformerComm>(false);
      foreach (IDataTransformerComm transform in transforms)
      {
        // Transforms are keyed by "virtualPath/virtualName"; a repeated key keeps the last
        // transform.
        m_transforms[StringUtilities.JoinBy(transform.VirtualPath, "/", transform.VirtualName)] = transform;
      }

      UpdateContext(context);
    }

    /// <summary>
    /// Updates the context.
    /// </summary>
    /// <param name="context">The context.</param>
    public void UpdateContext(ICommContext context)
    {
      IVirtualDataHandlerComm virtData = GetDataHandler(context);
      IViewSpec viewSpec = GetViewSpec(context);
      // Publishes data, aid and main view to the context, which is needed before other context
      // users run.
      context.AddObjectItem("Data", virtData);
      context.AddObjectItem("Aid", this);
      context.AddObjectItem("MainView", viewSpec);
    }

    /// <summary>
    /// Determines whether [has reference changed] [the specified context].
    /// </summary>
    /// <param name="context">The context.</param>
    /// <returns>
    ///   <c>true</c> if [has reference changed] [the specified context]; otherwise, <c>false</c>.
    /// </returns>
    public virtual bool HasReferenceChanged(ICommContext context)
    {
      if (GetData("ReferenceId", context) != null)
      {
        // Applying the reference view's values to the copy reveals whether the user picked a new
        // library entry; its raw value is kept for UpdateObjectReference.
        LibraryReferenceViewSpec spec = (LibraryReferenceViewSpec)GetCachedViewSpec("ReferenceId", context);
        IDocumentComm copy = GetFrontCopy(context);
        spec.ApplyValues(context, true);
        if (copy.HasUpdatesPending(context))
        {
          m_newReferenceId = spec.LastRawValue;
          return true;
        }
      }

      return false;
    }

    /// <summary>
    /// Determines whether [has reference copy changed] [the specified context].
    /// </summary>
    /// <param name="context">The context.</param>
    /// <returns>
    ///   <c>true</c> if [has reference copy changed] [the specified context]; otherwise, <c>false</c>.
    /// </returns>
    public virtual bool HasReferenceCopyChanged(ICommContext context)
    {
      if (GetData("ReferenceIdCopy", context) != null)
      {
        LibraryReferenceViewSpec spec = (LibraryReferenceViewSpec)GetCachedViewSpec("ReferenceIdCopy", context);
        IDocumentComm copy = GetFrontCopy(context);
        spec.ApplyValues(context, true);
        if (copy.HasUpdatesPending(context))
        {
          m_newReferenceId = spec.LastRawValue;
          return true;
        }
      }

      return false;
    }

    /// <summary>
    /// Updates the object reference.
    /// </summary>
    /// <param name="context">The context.</param>
    public virtual void UpdateObjectReference(ICommContext context)
    {
      UpdateContext(context);
      IGuidComm copy = GetFrontCopy(context);
      // Uses the id captured by the last reference-change check before the copy reloads its
      // reference.
      copy.ReferenceId = m_newReferenceId;
      copy.UpdateReference(context);
    }

    /// <summary>
    /// Sets the default.
    /// </summary>
    /// <param name="isDefault">The is default.</param>
    /// <param name="context">The context.</param>
    public virtual void SetDefault(bool isDefault, ICommContext context)
    {
      IViewSpec viewSpec = GetViewSpec(context);
    }

    /// <summary>
    /// Determines whether this view spec group is in the sync with its source object.
    /// </summary>
    /// <param name="context"> The context to use.</param>
    /// <returns>
    /// 	<c>true</c> if [is synching with source]; otherwise, <c>false</c>.
    /// </returns>
    public virtual bool IsSynching(ICommContext context)
    {
      IControlProxy proxy = GetViewSpec(context).ControlProxy;

      // Editors whose proxy is not an editor proxy are always treated as not synching.
      if (proxy is IEditorProxy)
      {
        return ((IEditorProxy)proxy).IsSynchronize;
      }

      return false;
    }

    /// <summary>
    /// Keeps the synchronized with source or keeps it independent.
    /// </summary>
    /// <param name="sync">
    /// if set to <c>true</c> [sync].
    /// </param>
    /// <param name="context">
    /// The context to use.
    /// </param>
    public virtual void KeepSynchronized(bool sync, ICommContext context)
    {
      // The local flag is stored even when the proxy cannot hold it, because the event handler
      // reads this flag.
      m_isSynching = sync;

      IControlProxy proxy = GetViewSpec(context).ControlProxy;
      if (proxy is IEditorProxy)
      {
        ((IEditorProxy)proxy).IsSynchronize = m_isSynching;
      }
    }

    /// <summary>
    /// Determines whether the specified data is valid.
    /// </summary>
    /// <param name="data">The data.</param>
    /// <param name="destPath">The dest path.</param>
    /// <param name="context">The context.</param>
    /// <returns></returns>
    public virtual CBPair<bool, string> IsValid(IViewSpec data, string destPath, ICommContext context)
    {
      CBPair<bool, string> retStr = new CBPair<bool, string>();

      return retStr;
    }

    #region Gui Data

    /// <summary>
    /// Updates the gui data cache.
    /// </summary>
    /// <param name="path"> The id.</param>
    /// <param name="spec"> The viewspec.</param>
    /// <param name="context">The context.</param>
    public virtual void UpdateViewSpecForPath(string path, IViewSpec spec, ICommContext context)
    {
      UpdateViewSpecForPath(path, string.Empty, spec, context);
    }

    /// <summary>
    /// Updates the view specified by the path
    /// </summary>
    /// <param name="path">The path.</param>
    /// <param name="selectionPath">The selection path.</param>
    /// <param name="spec">The specifier.</param>
    /// <param name="context">The context.</param>
    public virtual void UpdateViewSpecForPath(string path, string selectionPath, IViewSpec spec, ICommContext context)
    {
      //Make sure that all the objects are in the context
      UpdateContext(context);

      //Set the label
      CBPair<bool, string> labelStr = GetLabel(path);
      if (labelStr.First)
      {
        spec.Label = labelStr.Second;
      }

      // Caching by path replaces any earlier spec for the same path, while its selection path
      // entry stays keyed by the old spec.
      m_viewSpecCache[path] = spec;
      m_viewSelectionPaths[spec] = selectionPath;
      spec.DataPath = path;
      // An existing buddy is kept; only specs without one are tied to this aid.
      if (String.IsNullOrEmpty(spec.BuddyId))
      {
        spec.BuddyId = GUID;
      }

      //Update the context
      spec.CurrentContext = context;

      //Only update if there's a quantity
        if (spec is FloatViewSpec && !String.IsNullOrEmpty(((FloatViewSpec)spec).Quantity))
        {
          ((FloatViewSpec)spec).AcceptableUnits = StringUtilities.JoinByComma(context.CurrentMainApplication.GetAllAvailableUnitsForQuanitity(((FloatViewSpec)spec).Quantity, context));
        }
    }


    /// <summary>
    /// Removes the view spec.
    /// </summary>
    /// <param name="spec">The specifier.</param>
    /// <param name="context">The context.</param>
    public virtual void RemoveViewSpec(IViewSpec spec, ICommContext context)
    {
      //This is expensive...but safe
      if (m_viewSpecCache.ContainsKey(spec.Path))
      {
        m_viewSpecCache.Remove(spec.Path);
        m_viewSelectionPaths.Remove(spec);
        spec.CloseOut(context);
      }
    }

    /// <summary>
    /// Updates the cache of container views
    /// </summary>
    /// <param name="spec"> The specification data.</param>
    /// <param name="context"> The context.</param>
    public virtual void UpdateContainerViewSpec(IViewSpec spec, ICommContext context)
    {
      // Container specs are keyed by name, so a second spec with the same name replaces the first.
      m_containerViewSpecCache[spec.Name] = spec;
      spec.BuddyId = GUID;
    }

    /// <summary>
    /// Gets the view spec for the specified name in the given context.
    /// </summary>
    /// <param name="name">
    /// The name.
    /// </param>
    /// <param name="context">
    /// The context.
    /// </param>
    /// <returns>
    /// The view spec, or null if not found.
    /// </returns>
    public virtual IViewSpec GetContainerViewSpec(string name, ICommContext context)
    {
      if (m_containerViewSpecCache.ContainsKey(name))
      {
        return m_containerViewSpecCache[name];
      }

      return null;
    }

    /// <summary>
    /// Sets the data.
    /// </summary>
    /// <param name="path"> The id.</param>
    /// <param name="value"> The to set.</param>
    /// <param name="context"> The context.</param>
    /// <returns>
    /// The resulting status of the operation.
    /// </returns>
    public virtual GuiSetupDataStatus SetData(string path, object value, ICommContext context)
    {
      GuiSetupDataStatus retStatus = GuiSetupDataStatus.Changed;

      ICommBase cb = GetData(path, context);
      // A "Property" tag means the value lives as a property on the front document rather than in
      // an atom, so it is set there by path.
      if ((cb != null) && (cb.Tag != null) && (((string)cb.Tag) == "Property"))
      {
        IContainerComm virtCopy = GetDataHandler(context).DataCopy;
        if (virtCopy[0] is IContainerComm)
        {
          //It is a property. Set it
          ((IContainerComm)virtCopy[0]).SetPropertyOrAtomValue(path, value);
        }
      }
      else if (cb is IAtomComm)
      {
        //It is a data atom.  Set it
        ((IAtomComm)cb).RawValue = value;
      }

      // The status is recorded as Changed for every path, even when no branch above stored the
      // value.
      m_statusCache[path] = retStatus;
      return retStatus;
    }

    /// <summary>
    /// Gets the known data names.
    /// </summary>
    /// <param name="context">The context.</param>
    /// <returns></returns>
    public virtual List<string> GetKnownDataNames(ICommContext context)
    {
      List<string> retVal = new List<string>();
      foreach(string dataName in m_statusCache.Keys)
      {
        retVal.Add(dataName);
      }

      return retVal;
    }

    /// <summary>
    /// Gets the data status.
    /// </summary>
    /// <param name="path"> The path.</param>
    /// <param name="context"> The context to use.</param>
    /// <returns>
    /// The <see cref="GuiSetupDataStatus"/>.
    /// </returns>
    public virtual GuiSetupDataStatus GetDataStatus(string path, ICommContext context)
    {
      GuiSetupDataStatus retVal = GuiSetupDataStatus.Uninitialized;
      if (m_statusCache.ContainsKey(path))
      {
        return m_statusCache[path];
      }

      return retVal;
    }

    /// <summary>
    /// Gets all GUI info.
    /// </summary>
    /// <returns>
    /// The ids of all cached view specs.
    /// </returns>
    public virtual string GetAllGUIInfo(ICommContext context)
    {
      List<string> retInfo = new List<string>();
      foreach (string path in m_viewSpecCache.Keys)
      {
        IViewSpec spec = m_viewSpecCache[path];
        retInfo.Add(spec.GUID);
      }
      return StringUtilities.JoinByComma(retInfo);
    }

    /// <summary>
    /// Gets all GUIC ontainerInfo.
    /// </summary>
    /// <returns></returns>
    public virtual string GetAllGUIContainerInfo(ICommContext context)
    {
      List<string> retInfo = new List<string>();
      foreach (string path in m_containerViewSpecCache.Keys)
      {
        IViewSpec spec = m_containerViewSpecCache[path];
        retInfo.Add(spec.GUID);
      }
      return StringUtilities.JoinByComma(retInfo);
    }


    /// <summary>
    /// Gets all temporary data paths.
    /// </summary>
    /// <returns></returns>
    public virtual string GetAllTempDataPaths(ICommContext context)
    {
      List<string> retInfo = new List<string>();

      List<ICommBase> allComm = GetDataHandler(context).Temporary.GetCommChildren<ICommBase>(true);
      string tempGuid = GetDataHandler(context).Temporary.GUID;
      foreach (ICommBase comm in allComm)
      {
        if (!(comm is IContainerComm))
        {
          GuidPath gPath = new GuidPath(comm);
          // Only leaf items whose last GUID in their path is the temporary store are listed.
          if (gPath.GetLastGuid() == tempGuid)
          {
            retInfo.Add(gPath.GetPathFromLastGuid());
          }
        }
      }

      return StringUtilities.JoinByComma(retInfo);
    }

    /// <summary>
    /// Gets all temporary data paths.
    /// </summary>
    /// <returns></returns>
    public virtual List<CBPair<string, IAtomComm>> GetAllTempData(ICommContext context)
    {
      List<CBPair<string, IAtomComm>> retInfo = new List<CBPair<string, IAtomComm>>();

      List<ICommBase> allComm = GetDataHandler(context).Temporary.GetCommChildren<ICommBase>(true);
      string tempGuid = GetDataHandler(context).Temporary.GUID;
      foreach (ICommBase comm in allComm)
      {
        if (!(comm is IContainerComm))
        {
          GuidPath gPath = new GuidPath(comm);
          if (gPath.GetLastGuid() == tempGuid)
          {
						retInfo.Add(new CBPair<string, IAtomComm>(gPath.GetPathAfterLastGuid(), (IAtomComm)comm));
          }
        }
      }

      return retInfo;
    }

    /// <summary>
    /// Gets the temporary data snapshot.
    /// </summary>
    /// <param name="context">The context.</param>
    /// <returns></returns>
    public virtual string GetTempDataSnapshot(ICommContext context)
    {
      List<string> retInfo = new List<string>();

      List<CBPair<string, IAtomComm>> allComm = GetAllTempData(context);
      foreach (CBPair<string, IAtomComm> comm in allComm)
      {
        retInfo.Add("> " + comm.First + "=" + comm.Second.DisplayValue);
      }

      return StringUtilities.JoinByString(retInfo, "\n");
    }

    /// <summary>
    /// Gets the gui data.
    /// </summary>
    /// <param name="path"> The id.</param>
    /// <param name="context"> The context.</param>
    /// <returns>
    /// The gui data.
    /// </returns>
    public virtual CBPair<GuiSetupDataStatus, ICommBase> GetDataAndStatus(string path, ICommContext context)
    {
      ICommBase retData = null;
      CBPair<GuiSetupDataStatus, ICommBase> retVal = new CBPair<GuiSetupDataStatus, ICommBase>(GuiSetupDataStatus.Invalid, null);
      IVirtualDataHandlerComm dataHandler = GetDataHandler(context);
      IContainerComm virtCopy = dataHandler.DataCopy;
      // The front document of the working copy becomes the current document so path lookups
      // resolve against it.
      if ((virtCopy != null) && (virtCopy.Count > 0))
      {
        context.CurrentDocument = (IDocumentComm)virtCopy[0];
        retData = virtCopy[0].FindObject<ICommBase>(path, context);

        if (retData == null)
        {
          //Look at the immediate set of items
          retData = ((IContainerComm)virtCopy[0])[path];
        }
      }

      //Look through the temp
      ICommBase virtTemp = null;
      // Temporary data takes priority over the working copy; a path search in the temporary store
      // is done only when the copy had nothing.
      if (dataHandler.Temporary.Contains(path))
      {
        virtTemp = dataHandler.Temporary[path];
      }
      else if (retData == null)
      {
        virtTemp = dataHandler.Temporary.FindObject<ICommBase>(path, context);
      }
      if (virtTemp != null)
      {
        retData = virtTemp;
      }

      //Look through the properties
      if ((retData == null) || ((context.HasDataItem("GetFromCopy")) && ((bool)context.GetDataItem("GetFromCopy"))))
      {
        // This indexes the copy without a count check, so an empty or missing data copy fails here
        // whenever this branch is taken.
        if (virtCopy[0] is IContainerComm)
        {
          object oproperty = virtCopy[0].GetPropertyOrAtomValue(path);
          if (oproperty == null)
          {
            if (retData == null)
            {
              // A missing property gets an empty-string placeholder tagged "Property", so SetData
              // later routes writes to the front document's property.
              retData = CommFactory.ConvertToComm("");
              retData.Name = path;
              retData.Tag = "Property";
            }
          }
          else if (oproperty is ICommBase)
          {
            retData = (ICommBase)oproperty;
          }
          else
          {
            retData = CommFactory.ConvertToComm(oproperty);
            retData.Name = path;
            retData.Tag = "Property";
          }
        }
      }

      if (retData != null)
      {
        // Every path that returns data gets a status entry, starting as Uninitialized.
        if (!m_statusCache.ContainsKey(path))
        {
          m_statusCache[path] = GuiSetupDataStatus.Uninitialized;
        }
        retVal.First = m_statusCache[path];
        retVal.Second = retData;
      
      }

      return retVal;
    }

    /// <summary>
    /// Gets the gui data.
    /// </summary>
    /// <param name="path"> The id.</param>
    /// <param name="context"> The context.</param>
    /// <returns>
    /// The gui data.
    /// </returns>
    public virtual ICommBase GetData(string path, ICommContext context)
    {
      return GetDataAndStatus(path, context).Second;
    }

    /// <summary>
    /// Gets the front copy.
    /// </summary>
    /// <param name="context">The context.</param>
    /// <returns></returns>
    public virtual IDocumentComm GetFrontCopy(ICommContext context)
    {
      // Assumes the working copy holds at least one item, the document being edited.
      return (IDocumentComm)GetDataHandler(context).DataCopy[0];
    }

    /// <summary>
    /// Gets the front default.
    /// </summary>
    /// <param name="context">The context.</param>
    /// <returns></returns>
    public virtual IDocumentComm GetFrontDefault(ICommContext context)
    {
      return (IDocumentComm)GetDataHandler(context).Defaults[0];
    }

    /// <summary>
    /// Gets the cached gui info.
    /// </summary>
    /// <param name="path">The path.</param>
    /// <param name="context">The context.</param>
    /// <returns></returns>
    public virtual IViewSpec GetCachedViewSpec(string path, ICommContext context)
    {
      if (m_viewSpecCache.ContainsKey(path))
      {
        return m_viewSpecCache[path];
      }

      return null;
    }

    /// <summary>
    /// Gets the view spec for path.
    /// </summary>
    /// <param name="path">The path.</param>
    /// <param name="parent">The parent.</param>
    /// <param name="addToParent">if set to <c>true</c> [add to parent].</param>
    /// <param name="context">The context.</param>
    /// <returns></returns>
    public virtual IViewSpec GetViewSpecForPath(string path, IViewSpec parent, bool addToParent, ICommContext context)
    {
      IViewSpec retSpec;
      ICommBase data = GetData(path, context);
      // A property placeholder has no parent, so it is parked in the temporary store, once per
      // path, to give the view a real data object.
      if (data.Parent == null)
      {
        if (data.Tag is String)
        {
          if ((String)data.Tag == "Property")
          {
            IVirtualDataHandlerComm virtData = GetDataHandler(context);
            if (!virtData.Temporary.Contains(path))
            {
              virtData.Temporary.Add(data);
            }
          }
        }
      }
      
      // A null view means no view type matches this data; the caller gets null and nothing is
      // cached or added.
      retSpec = GuiSpecManager.Instance.GetView(data, parent);
      if (retSpec == null)
      {
        return null;
      }
      UpdateViewSpecForPath(path, retSpec, context);
      // Set after UpdateViewSpecForPath, so this aid always becomes the buddy even when the spec
      // already had one.
      retSpec.BuddyId = GUID;
      retSpec.Name = data.Name;

      if (addToParent)
      {
        parent.Add(retSpec);
      }

      return retSpec;
    }
    #endregion

    #region Event Handling

    /// <summary>
    /// Handles an event from another object.
    /// </summary>
    /// <param name="sender">The object that triggered the event.</param>
    /// <param name="args"> Information about the event.</param>
    public override void HandleCommandEvent(ICommBase sender, CommandEventArgs args)
    {
      if (m_blockHandleEvents)
      {
        return;
      }

      // Events raised while the GUI is refreshing are dropped so the refresh cycle is not
      // re-entered.
      if (m_isRefreshingGui)
      {
        return;
      }

      bool bBusy = false;
      bool bSuspended = false;
      // Set before any early return below so that events raised by this handler's own validate,
      // apply or layout calls are ignored; every path that returns must clear it again, as the
      // sender-type check does.
      m_blockHandleEvents = true;

      IViewSpec viewSpec = GetViewSpec(args.Context);
      // Only edits coming from a view spec on an editor view are handled; the flag is reset here
      // because this return skips the cleanup at the end.
      if(!(sender is IViewSpec) || !(viewSpec is EditorViewSpec))
      {
        m_blockHandleEvents = false;
        return;
      }

      IViewSpec view = (IViewSpec)sender;
      EditorViewSpec editorViewSpec = viewSpec as EditorViewSpec;

      //Run scripts to update values.
      if ((args.CommandName == "KeyStrokeAction") || (args.CommandName == "MouseAction"))
      {
      }
      else if (args.CommandName == "Selected")
      {
        // Only views registered with a selection path write their selected id back to the data.
        if (m_viewSelectionPaths.ContainsKey((IViewSpec)sender))
        {
          args.Context.AddObjectItem("ViewThatChanged", view);
          args.Context.AddDataItem("NameOfViewThatChanged", view.Name);
          args.Context.AddDataItem("ViewCommandName", args.CommandName);
          args.Context.AddDataItem("PathOfViewThatChanged", view.Path);
          args.Context.AddDataItem("DataPathOfViewThatChanged", view.DataPath);
          args.Context.AddDataItem("ViewSelectionId", view.SelectedId);
          args.Context.AddDataItem("ValueOfViewThatChanged", view.SelectedId);
          // The selected id is stored under the selection path recorded for this view, which is
          // empty for views registered without one.
          SetData(m_viewSelectionPaths[view], view.SelectedId, args.Context);
          viewSpec.SuspendGuiUpdates(true, args.Context);
          viewSpec.ValidateValues(args.Context, true);
          bSuspended = true;
        }
      }
      else if ((view is RadioButtonViewSpec) && ((args.CommandName == "Checked") || ((args.CommandName == "ValueChanged") && (String.IsNullOrEmpty((String)(args.Data["ValueChanged"]))))))
      {
      }
      else if ((view is BooleanViewSpec) && (args.CommandName == "Checked"))
      {
      }
      else if ((view is RadioButtonViewSpec) && !m_viewSpecCache.ContainsValue(view))
      {
      }
      else if ((view is ButtonViewSpec) && (args.CommandName == "Pressed"))
      {

      }
      else
      {
        //Find info about the event (something brought up from the resource viewer for instance)
        string path = string.Empty;
        // Reverse lookup of the data path for the sender; path stays empty when the view is not
        // cached.
        foreach (string viewPath in m_viewSpecCache.Keys)
        {
          if (m_viewSpecCache[viewPath] == view)
          {
            path = viewPath;
            break;
          }
        }

        UpdateContext(args.Context);
        args.Context.AddObjectItem("ViewThatChanged", view);
        args.Context.AddDataItem("NameOfViewThatChanged", view.Name);
        args.Context.AddDataItem("ViewCommandName", args.CommandName);
        // Missing event data keys fall back to an empty string so scripts always find these
        // context items.
        args.Context.AddDataItem("ValueOfViewThatChanged", args.Data.ContainsKey("ValueChanged") ? args.Data["ValueChanged"] : "");
        args.Context.AddDataItem("OriginalValueOfViewThatChanged", args.Data.ContainsKey("OriginalValue") ? args.Data["OriginalValue"] : "");
        args.Context.AddDataItem("OriginalDataValueOfViewThatChanged", args.Data.ContainsKey("TargetValueBeforeChange") ? args.Data["TargetValueBeforeChange"] : "");
        args.Context.AddDataItem("PathOfViewThatChanged", view.Path);
        args.Context.AddDataItem("DataPathOfViewThatChanged", view.DataPath);
        // An unchecked radio button takes no part in validate and apply; only a checked one does,
        // because unchecking fires alongside the checked button's own event.
        if ((!(view is RadioButtonViewSpec)) || (((RadioButtonViewSpec)view).Checked))
        {
          bBusy = true;
          bSuspended = true;
          viewSpec.SuspendGuiUpdates(true, args.Context);

          editorViewSpec.StartBusy(args.Context);

          editorViewSpec.ValidateValues(args.Context, true);

          if (!DiscontinueEventProcessing)
          {
            //Some GUIs have two reference IDs, One is the ReferenceId and 
            //the other is the ReferenceIdCopy.  In these cases, the only changed value is the 
            //ReferenceId but we need to push the details into the ReferenceIdCopy entry.  I think
            //this is to help handle resetting to default, but we need to take care of it here
            bool forceCopyChange = false;
            // A changed ReferenceId or ReferenceIdCopy means the referenced library entry changed,
            // so the whole front copy must be reloaded instead of applying single values.
            if ((view.Name == "ReferenceId") && (HasReferenceChanged(args.Context)))
            {
              forceCopyChange = true;
            }
            else if ((view.Name == "ReferenceIdCopy") && (HasReferenceCopyChanged(args.Context)))
            {
              forceCopyChange = true;
            }

            // When synching, edits are applied to the source data; otherwise they only go to the
            // working copy.
            if (m_isSynching)
            {
              if (forceCopyChange)
              {
                //We need to replace the entire DataCopy so it has the new object.
                UpdateObjectReference(args.Context);

                // After the reference is swapped, the views are refreshed from the new copy before
                // applying, so stale field values are not written back.
                editorViewSpec.RefreshValuesFromCopy(args.Context, true);

                if (!DiscontinueEventProcessing)
                {
                  editorViewSpec.ApplyValues(args.Context, true);
                }
                LayoutHasChanged = true;

              }
              else
              {
                //Refresh any remaining scripts
                if ((ScriptRequestsRefresh == true) || (ScriptRequestsRefreshFromCopy == true))
                {
                  LayoutHasChanged = true;
                }
                editorViewSpec.ApplyValues(args.Context, true);
              }
            }
            else
            {
              if (forceCopyChange)
              {
                //We need to replace the entire DataCopy so it has the new object.
                UpdateObjectReference(args.Context);
                editorViewSpec.RefreshValuesFromCopy(args.Context, true);
                LayoutHasChanged = true;
              }
              else
              {
                //Refresh any remaining scripts
                if ((ScriptRequestsRefresh == true) || (ScriptRequestsRefreshFromCopy == true))
                {
                  LayoutHasChanged = true;
                }
                editorViewSpec.ApplyValuesToCopy(args.Context, true);
              }
            }
          }

          if ((ScriptRequestsRefresh == true) || (ScriptRequestsRefreshFromCopy == true))
          {
            LayoutHasChanged = true;
          }

          // The discontinue request is consumed here so it only stops processing for the current
          // event, not for the next one.
          DiscontinueEventProcessing = false;
        }
        else
        {
          // Only views registered in the cache apply their values; unknown views are ignored.
          if (m_viewSpecCache.ContainsValue(view))
          {
            view.ApplyValues(args.Context, true);
          }
        }
      }

      //Cleanup
      m_blockHandleEvents = false;

      // The layout is redrawn once after the event, before busy ends and GUI updates resume, and
      // the flag is cleared so the next event starts without a pending relayout.
      if (LayoutHasChanged)
      {
        viewSpec.PerformLayout(args.Context, true);
        LayoutHasChanged = false;
      }

      if (bBusy)
      {
        editorViewSpec.EndBusy(args.Context);
      }

      // Updates suspended during a selection or a value change are resumed last, so the layout and
      // value changes above are shown in one redraw.
      if (bSuspended)
      {
        viewSpec.ResumeGuiUpdates(true, args.Context);
      }
    }

    #endregion
  }
}
