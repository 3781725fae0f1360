using System;
using System.Collections.Generic;
using System.Linq;
using System.ComponentModel;


using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Commands;

namespace Welvoro.Comm.Guids
{
  /// <summary>
  /// Base communication class for a macro.
  /// </summary>
  public abstract class MacroComm : DocumentComm, IMacroComm
  {
    /// <summary>
    /// Placeholder tokens that may appear in FullText. GetFullScript replaces only the DoWork
    /// token; the import and CanRun tokens are left as they are in the returned script.
    /// </summary>
    public const string ScriptImportTokenName = "#!!!Imports!!!";
    public const string ScriptDoWorkTokenName = "#!!!DoWork!!!";
    public const string ScriptCanRunTokenName = "#!!!CanRun!!!";

    /// <summary>
    /// Default code blocks start with two spaces so they sit indented inside an enclosing class
    /// body; the indentation must stay consistent with the surrounding script text.
    /// </summary>
    public const string ScriptCanDoCodeBlockDefault = "  def CanRun(self, context):\n    return True\n";
    public const string ScriptDoCodeBlockDefault = "  def DoWork(self, context):\n    print context\n";

    #region Fields

    /// <summary>
    /// A dictionary of variables.
    /// </summary>
    private IDictionary<string, object> m_variables = null;
    /// <summary>
    /// Script import statements.
    /// </summary>
    private string m_imports = null;
    /// <summary>
    /// Script body text.
    /// </summary>
    private string m_bodyText;
    /// <summary>
    /// Full script text.
    /// </summary>
    private string m_fullText;
    /// <summary>
    /// A list of input labels for GUI support to compliment or override those in the Macros folder.
    /// </summary>
    private string m_inputLabels = null;
    /// <summary>
    /// A list of values for inputs containing just items.
    /// </summary>
    private string m_inputLists;
    /// <summary>
    /// Script to set default values for inputs on startup.
    /// </summary>
    private string m_inputScript = null;
    /// <summary>
    /// The number of times this macro has run.
    /// </summary>
    private int m_numRuns = 0;
    /// <summary>
    /// An id for thread to run the macro. Can be used to select a thread
    /// or tell if the task should start a new thread or be added to the existing thread.
    /// </summary>
    private string m_threadId;
    /// <summary>
    /// The input data path to the parameter that is listened to, indicating when to run.
    /// </summary>
    private string m_listenerPaths;
    /// <summary>
    /// The input project path to the piece of script to be run.
    /// </summary>
    private string m_scriptPaths;
    /// <summary>
    /// Flag to indicate that this macro is a template whose inputs are generated from the database fields. -
    /// The only reason to do this is for a template that can be selected from a list and whose data fields are dynamic.
    /// </summary>
    private bool m_isTemplate = false;
    /// <summary>
    /// The resources to be imported for this script.
    /// </summary>
    private string m_resources;
    /// <summary>
    /// The mode type for this macro.
    /// </summary>
    private MacroModeType m_mode;
    private MacroRunType m_runType;
    /// <summary>
    /// The current CommContext.
    /// </summary>
    private ICommContext m_curContext = null;

    private string m_mimeType;
    private int m_portId;
    private bool m_isInitializedAtStart = false;
    private bool m_isRunAtStart = false;
    private bool m_isDisabled = false;
    private bool m_willStopAnyRunning = false;
    private bool m_isRunOnGuiThread = false;
    private bool m_isDebugOn = false;
    private bool m_isActive = false;
    private string m_logPath;
    private bool m_compileAtStart = false;
    private bool m_hasBeenInitialized = false;
    private bool m_hasBeenCompiled = false;
    private bool m_hasBeenRun = false;
    private MacroStatusType m_status;
    private MacroReturnType m_returnType;
    private DoubleComm m_frequency;
    private DoubleComm m_maximumRunTime;
    private DateTime m_lastSuccessfulRun;
    private DateTime m_lastFailedRun;
    private DateTime m_lastRunStarted;
    private DateTime m_runOriginalStartTime;
    private DateTime m_nextRunStartTime;
    private bool m_generateViewSpecInputForm = false;

    /// <summary>
    /// Each new macro starts with the default CanRun and DoWork blocks, so these properties are
    /// never null until a caller assigns null.
    /// </summary>
    private string m_canDoCodeBlock = ScriptCanDoCodeBlockDefault;
    private string m_doCodeBlock = ScriptDoCodeBlockDefault;

    private bool m_scriptEnabled = true;

    protected ITemplateComm m_currentTemplate = null;
    private bool m_isGuiAvailable = true;
    #endregion

    #region Constructors

    /// <summary>
    /// Initializes a new instance of the macro communication class.
    /// </summary>
    public MacroComm() : base()
    {
      // The child names must match the indexer lookups in Results, Inputs and Variables; renaming
      // one here makes the matching property cast fail or return nothing.
      Add(new SimpleContainerComm() { Name = "Results" });
      Add(new SimpleContainerComm() { Name = "Inputs" });
      Add(new SimpleContainerComm() { Name = "Variables" });
      // Frequency and MaximumRunTime are created once and kept in fields as well as added as
      // children, so the getters return the same instance that the container holds.
      m_frequency = new DoubleComm(0, "Time", "min");
      Add("Frequency", m_frequency);
      m_maximumRunTime = new DoubleComm(0, "Time", "min");
      Add("MaximumRunTime", m_maximumRunTime);
    }

    #endregion

    #region Public Properties

    /// <summary>
    /// Script import statements.
    /// </summary>
    [Category("Macro")]
    [Description("")]
    [StateProperty(FieldTypes.Text)]
    public virtual string ImportNamespaces
    {
      get { return m_imports; }
      set { m_imports = value; }
    }

    /// <summary>
    /// Script body text.
    /// </summary>
    [Category("Macro")]
    [Description("")]
    [StateProperty(FieldTypes.Text)]
    public virtual string BodyText
    {
      get { return m_bodyText; }
      set { m_bodyText = value; }
    }

    /// <summary>
    /// Full script text.
    /// </summary>
    [Category("Macro")]
    [Description("")]
    [StateProperty(FieldTypes.Text)]
    public virtual string FullText
    {
      get { return m_fullText; }
      set { m_fullText = value; }
    }

    /// <summary>
    /// The input project path to the piece of script to be run.
    /// </summary>
    [Category("Macro")]
    [Description("")]
    [StateProperty(FieldTypes.Text)]
    public virtual string ScriptPaths
    {
      get { return m_scriptPaths; }
      set { m_scriptPaths = value; }
    }

    /// <summary>
    /// The mode type for this macro.
    /// </summary>
    [Category("Macro")]
    [Description("")]
    [StateProperty(FieldTypes.String50)]
    public virtual MacroModeType MacroMode
    {
      get { return m_mode; }
      set { m_mode = value; }
    }

    /// <summary>
    /// The status of this macro.
    /// </summary>
    [Category("Macro")]
    [Description("")]
    [StateProperty(FieldTypes.String50)]
    public virtual MacroStatusType MacroStatus
    {
      get { return m_status; }
      set { m_status = value; }
    }

    /// <summary>
    /// The run type for this macro.
    /// </summary>
    [Category("Macro")]
    [Description("")]
    [StateProperty(FieldTypes.String50)]
    public virtual MacroRunType RunType
    {
      get { return m_runType; }
      set { m_runType = value; }
    }

    /// <summary>
    /// The number of times this macro has run.
    /// </summary>
    [Category("Macro")]
    [Description("")]
    [StateProperty(FieldTypes.Integer)]
    public virtual int NumRuns
    {
      get { return m_numRuns; }
      set { m_numRuns = value; }
    }

    [Category("Macro")]
    [Description("")]
    [StateProperty(FieldTypes.Integer)]
    public virtual int PortId
    {
      get { return m_portId; }
      set { m_portId = value; }
    }

    /// <summary>
    /// An id for thread to run the macro. Can be used to select a thread
    /// or tell if the task should start a new thread or be added to the existing thread.
    /// </summary>
    [Category("Macro")]
    [Description("")]
    [StateProperty(FieldTypes.String50)]
    public virtual string ThreadId
    {
      get { return m_threadId; }
      set { m_threadId = value; }
    }

    /// <summary>
    /// The input data path to the parameter that is listened to, indicating when to run.
    /// </summary>
    [Category("Macro")]
    [Description("")]
    [StateProperty(FieldTypes.Text)]
    public virtual string ListenerPaths
    {
      get { return m_listenerPaths; }
      set { m_listenerPaths = value; }
    }

    /// <summary>
    /// The Communication for the Results.
    /// </summary>
    public IContainerComm Results
    {
      // The cast assumes the child named "Results" is still an IContainerComm; replacing it with
      // another kind of object makes this getter throw.
      get { return (IContainerComm)this["Results"]; }
    }

    /// <summary>
    /// The Communication for the Variables.
    /// </summary>
    public IContainerComm Variables
    {
      get { return (IContainerComm)this["Variables"]; }
    }

    /// <summary>
    /// The Communication for the Inputs.
    /// </summary>
    public IContainerComm Inputs
    {
      get { return (IContainerComm)this["Inputs"]; }
    }

    /// <summary>
    /// A reference to the SpecSystem. 
    /// </summary>
    public ISpecSystem MacroSystem
    {
      get
      {
        // The parent is looked up once and cached. If no ISpecSystem parent is found, the lookup
        // runs again on every access until one is found. A macro moved under a different parent
        // keeps the old cached system.
        if (m_macroSystem == null)
        {
          m_macroSystem = this.GetCommParent<ISpecSystem>();
        }
        return m_macroSystem;
      }
    }
    private ISpecSystem m_macroSystem;

    [Category("Macro")]
    [Description("")]
    [StateProperty(FieldTypes.Boolean)]
    public bool IsInitializedAtStart
    {
      get { return m_isInitializedAtStart; }
      set { m_isInitializedAtStart = value; }
    }

    [Category("Macro")]
    [Description("")]
    [StateProperty(FieldTypes.Boolean)]
    public bool IsRunAtStart
    {
      get { return m_isRunAtStart; }
      set { m_isRunAtStart = value; }
    }

    [Category("Macro")]
    [Description("")]
    [StateProperty(FieldTypes.Boolean)]
    public bool IsDisabled
    {
      get { return m_isDisabled; }
      set { m_isDisabled = value; }
    }

    [Category("Macro")]
    [Description("")]
    [StateProperty(FieldTypes.Boolean)]
    public bool IsStoppingOthersAtStart
    {
      get { return m_willStopAnyRunning; }
      set { m_willStopAnyRunning = value; }
    }

    [Category("Macro")]
    [Description("")]
    [StateProperty(FieldTypes.Boolean)]
    public bool IsRunOnGuiThread
    {
      get { return m_isRunOnGuiThread; }
      set { m_isRunOnGuiThread = value; }
    }

    [Category("Macro")]
    [Description("")]
    [StateProperty(FieldTypes.Boolean)]
    public bool IsDebugOn
    {
      get { return m_isDebugOn; }
      set { m_isDebugOn = value; }
    }

    [Category("Macro")]
    [Description("")]
    [StateProperty(FieldTypes.Boolean)]
    public bool IsGuiAvailable
    {
      get { return m_isGuiAvailable; }
      set { m_isGuiAvailable = value; }
    }

    [Category("Macro")]
    [Description("")]
    [StateProperty(FieldTypes.Boolean)]
    public bool IsActive
    {
      get { return m_isActive; }
      set { m_isActive = value; }
    }

    [Category("Macro")]
    [Description("")]
    [StateProperty(FieldTypes.String255)]
    public string LogPath
    {
      get { return m_logPath; }
      set { m_logPath = value; }
    }

    /// <summary>
    /// The StateProperty field type is Boolean even though the property is an enum, so the stored
    /// value follows whatever that attribute's handling does with an enum.
    /// </summary>
    [Category("Macro")]
    [Description("")]
    [StateProperty(FieldTypes.Boolean)]
    public MacroReturnType ReturnType
    {
      get { return m_returnType; }
      set { m_returnType = value; }
    }

    [Browsable(false)]
    public DoubleComm Frequency
    {
      get { return m_frequency; }
    }


    [Browsable(false)]
    public DoubleComm MaximumRunTime
    {
      get { return m_maximumRunTime; }
    }

    [Category("Macro")]
    [Description("")]
    [StateProperty(FieldTypes.Date)]
    public DateTime LastSuccessfulRun
    {
      get { return m_lastSuccessfulRun; }
      set { m_lastSuccessfulRun = value; }
    }

    [Category("Macro")]
    [Description("")]
    [StateProperty(FieldTypes.Date)]
    public DateTime LastFailedRun
    {
      get { return m_lastFailedRun; }
      set { m_lastFailedRun = value; }
    }

    [Category("Macro")]
    [Description("")]
    [StateProperty(FieldTypes.Date)]
    public DateTime LastRunStarted
    {
      get { return m_lastRunStarted; }
      set { m_lastRunStarted = value; }
    }

    [Category("Macro")]
    [Description("")]
    [StateProperty(FieldTypes.Boolean)]
    public bool IsToGenerateViewSpecInputForm
    {
      get { return m_generateViewSpecInputForm; }
      set { m_generateViewSpecInputForm = value; }
    }

    [Category("Macro")]
    [Description("")]
    [StateProperty(FieldTypes.Date)]
    public DateTime RunOriginalStartTime
    {
      get { return m_runOriginalStartTime; }
      set { m_runOriginalStartTime = value; }
    }

    [Category("Macro")]
    [Description("")]
    [StateProperty(FieldTypes.Date)]
    public DateTime NextRunStartTime
    {
      get { return m_nextRunStartTime; }
      set { m_nextRunStartTime = value; }
    }

    public string CanDoWorkBlock
    {
      get { return m_canDoCodeBlock; }
      set { m_canDoCodeBlock = value; }
    }

    public string DoWorkBlock
    {
      get { return m_doCodeBlock; }
      set { m_doCodeBlock = value; }
    }

    public bool IsCompiled
    {
      get { return m_hasBeenCompiled; }
      set { m_hasBeenCompiled = value; }
    }

    public bool IsCompiledAtStart
    {
      get { return m_compileAtStart; }
      set { m_compileAtStart = value; }
    }

    /// <summary>
    /// The depth of event handling calls.
    /// </summary>
    [Category("Command")]
    [Description("The depth of event handling calls.")]
    public virtual int EventHandlingDepth
    {
      // A plain counter with no guard. Callers that raise or lower it must keep the count balanced
      // themselves.
      get { return m_eventDepth; }
      set { m_eventDepth = value; }
    }
    private int m_eventDepth;

    #endregion

    #region Interface Methods

    /// <summary>
    /// The context is not used here. Overrides can use it. Throws if FullText is null; if BodyText
    /// is null, every DoWork token is removed.
    /// </summary>
    public virtual string GetFullScript(ICommContext context)
    {
      return FullText.Replace(Guids.MacroComm.ScriptDoWorkTokenName, BodyText);
    }

    /// <summary>
    /// Initialization runs only before the first successful InitializeMacro. If that call throws,
    /// m_hasBeenInitialized stays false and the next run tries again.
    /// </summary>
    public virtual void RunMacro(ICommContext context)
    {
      if (!m_hasBeenInitialized)
      {
        InitializeMacro(context);
      }

      string fullScript = GetFullScript(context);
      // Each run replaces m_currentTemplate with a new object built from the current script text.
      // The object is only created and named here; nothing in this method executes it.
      if (MacroMode == MacroModeType.Template)
      {
        m_currentTemplate = new TemplateComm(fullScript);
        m_currentTemplate.Name = "MacroTemplate";
        return;
      }
      else if (MacroMode == MacroModeType.Script)
      {
        m_currentTemplate = new ScriptComm(fullScript);
        m_currentTemplate.Name = "MacroScript";
        return;
      }
      else // single as a single expression used as a test; not a template, or a script (which could have no DoWork).
      {
        // Every mode other than Template and Script falls through to this branch, including any
        // mode values added later.
        m_currentTemplate = new TemplateComm(fullScript);
        m_currentTemplate.Name = "MacroSingleExpression";
        return;
      }
    }

    /// <summary>
    /// Throws if ListenerPaths is null. Each listener path is registered before this macro is added
    /// as an event handler. Calling this method again registers the paths and the handler again.
    /// </summary>
    public virtual void InitializeMacro(ICommContext context)
    {
      InitializeVariables(context);
      IDataSystem ds = context.CurrentApplication.GetDataSystem(context);
      // Every comma-separated listener path registers this macro's GUID with the data system under
      // the "Macro" category.
      foreach (string path in ListenerPaths.SplitByComma())
      {
        ds.AddDataItem(path, "Macro", this.GUID, context);
      }
      if (MacroSystem != null)
      {
        MacroSystem.AddEventHandler(this);
      }
      m_hasBeenInitialized = true;
    }

    /// <summary>
    /// Every child of Variables must implement IMacroVariableComm; any other child makes the cast
    /// throw and stops the loop, so later variables are left uninitialized.
    /// </summary>
    public virtual void InitializeVariables(ICommContext context)
    {
      foreach (ICommBase com in Variables)
      {
        IMacroVariableComm variable = (IMacroVariableComm)com;
        variable.InitializeVariable(context);
      }
    }

    /// <summary>
    /// Tests the macro. Always returns false.
    /// </summary>
    public virtual bool TestMacro(ICommContext context)
    {
      return false;
    }

    /// <summary>
    /// When no ISpecSystem parent exists, the event is dropped without any error.
    /// </summary>
    public void RaiseEvent(ICommBase sender, CommandEventArgs args)
    {
      if (MacroSystem != null)
      {
        MacroSystem.RaiseEvent(sender, args);
      }
    }

    /// <summary>
    /// Compiles the macro. Always returns false.
    /// </summary>
    /// <param name="context">The CommContext containing the routine to modify.</param>
    public bool CompileMacro(ICommContext context)
    {
      return false;
    }

    /// <summary>
    /// Does nothing, so events sent to this macro after AddEventHandler have no effect here;
    /// subclasses cannot override it because it is not virtual.
    /// </summary>
    public void HandleCommandEvent(Base.ICommBase sender, CommandEventArgs args)
    {
    }
    #endregion
  }
}
