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
  /// Communication class for a macro input.
  /// </summary>
  public class MacroInputComm : DocumentComm, IMacroInputComm
  {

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
    /// The string of variable data paths that the macro script is to sample at run time.
    /// </summary>
    private string m_variablePaths;
    /// <summary>
    /// The string variable names used in the macro script to reference the sampled data paths.
    /// </summary>
    private string m_variableNames;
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
    /// Run type, mime type and the other script fields below are declared but no property on this
    /// class exposes them.
    /// </summary>
    private MacroRunType m_runType;
    /// <summary>
    /// The current CommContext.
    /// </summary>
    private ICommContext m_curContext = null;

    private string m_mimeType;
    /// <summary>
    /// The input fields below back the public input properties and are plain storage with no
    /// validation.
    /// </summary>
    private string m_inputParentPath;
    private MacroInputMode m_inputMode;
    private MacroInputDataType m_inputDataType;
    private string m_inputLabel;
    private string m_inputDataPath;
    private bool m_isReadOnly;
    private bool m_isDisabled;
    private bool m_scriptEnabled = true;

    /// <summary>
    /// New inputs default to the Input display type. Every other enum field here takes its type's
    /// default value.
    /// </summary>
    private MacroInputDisplayType m_inputDisplayType = MacroInputDisplayType.Input;
    /// <summary>
    /// The depth of event handling calls.
    /// </summary>
    private int m_eventDepth;
    private string m_inputVariable;

    #endregion

    #region Constructors

    /// <summary>
    /// Initializes a new instance of the macro input communication class.
    /// </summary>
    public MacroInputComm() : base()
    {
    }

    #endregion

    #region Public Properties

    /// <summary>
    /// Labels, lists and script are stored as free text. Nothing in this class parses them.
    /// </summary>
    [Category("Macro Input")]
    [Description("")]
    [StateProperty(FieldTypes.Text)]
    public virtual string InputLabels
    {
      get { return m_inputLabels; }
      set { m_inputLabels = value; }
    }

    [Category("Macro Input")]
    [Description("")]
    [StateProperty(FieldTypes.Text)]
    public virtual string InputList
    {
      get { return m_inputLists; }
      set { m_inputLists = value; }
    }

    [Category("Macro Input")]
    [Description("")]
    [StateProperty(FieldTypes.Text)]
    public virtual string InputScript
    {
      get { return m_inputScript; }
      set { m_inputScript = value; }
    }

    /// <summary>
    /// The number of times this macro has run.
    /// </summary>
    [Category("Macro Input")]
    [Description("")]
    [StateProperty(FieldTypes.Integer)]
    public virtual int NumRuns
    {
      get { return m_numRuns; }
      set { m_numRuns = value; }
    }

    /// <summary>
    /// An id for thread to run the macro. Can be used to select a thread
    /// or tell if the task should start a new thread or be added to the existing thread.
    /// </summary>
    [Category("Macro Input")]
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
    [Category("Macro Input")]
    [Description("")]
    [StateProperty(FieldTypes.Text)]
    public virtual string ListenerPaths
    {
      get { return m_listenerPaths; }
      set { m_listenerPaths = value; }
    }

    /// <summary>
    /// The depth of event handling calls.
    /// </summary>
    [Category("Macro Input")]
    [Description("The depth of event handling calls.")]
    public virtual int EventHandlingDepth
    {
      // Reading or writing this value has no side effects, so any depth tracking is up to callers.
      get { return m_eventDepth; }
      set { m_eventDepth = value; }
    }

    [Category("Macro Input")]
    [Description("")]
    [StateProperty(FieldTypes.Text)]
    public string InputParentPath
    {
      get { return m_inputParentPath; }
      set { m_inputParentPath = value; }
    }

    [Category("Macro Input")]
    [Description("")]
    [StateProperty(FieldTypes.String50)]
    public MacroInputMode InputMode
    {
      get { return m_inputMode; }
      set { m_inputMode = value; }
    }

    [Category("Macro Input")]
    [Description("")]
    [StateProperty(FieldTypes.String50)]
    public MacroInputDisplayType InputDisplayType
    {
      get { return m_inputDisplayType; }
      set { m_inputDisplayType = value; }
    }

    [Category("Macro Input")]
    [Description("")]
    [StateProperty(FieldTypes.String50)]
    public MacroInputDataType InputDataType
    {
      get { return m_inputDataType; }
      set { m_inputDataType = value; }
    }

    [Category("Macro Input")]
    [Description("")]
    [StateProperty(FieldTypes.Text)]
    public string InputLabel
    {
      get { return m_inputLabel; }
      set { m_inputLabel = value; }
    }

    [Category("Macro Input")]
    [Description("")]
    [StateProperty(FieldTypes.Text)]
    public string InputDataPath
    {
      get { return m_inputDataPath; }
      set { m_inputDataPath = value; }
    }

    [Category("Macro Input")]
    [Description("")]
    [StateProperty(FieldTypes.Boolean)]
    public bool IsReadOnly
    {
      get { return m_isReadOnly; }
      set { m_isReadOnly = value; }
    }

    [Category("Macro Input")]
    [Description("")]
    [StateProperty(FieldTypes.Boolean)]
    public bool IsDisabled
    {
      get { return m_isDisabled; }
      set { m_isDisabled = value; }
    }

    [Category("Macro Input")]
    [Description("")]
    [StateProperty(FieldTypes.Text)]
    public string InputVariable
    {
      get { return m_inputVariable; }
      set { m_inputVariable = value; }
    }

    #endregion

    #region Interface Methods

    /// <summary>
    /// The event and lifecycle methods below have empty bodies, so calling them on an input has no
    /// effect. Because they are not virtual, subclasses cannot replace them through this type.
    /// </summary>
    public void HandleCommandEvent(Base.ICommBase sender, CommandEventArgs args)
    {
    }
    public void RaiseEvent(ICommBase sender, CommandEventArgs args)
    {
    }

    public void InitializeMacroInput(ICommContext context)
    {
    }

    public void RunMacroInput(ICommContext context)
    {
    }

    #endregion
  }
}
