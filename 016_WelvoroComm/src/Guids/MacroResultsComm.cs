/*
 * Holds the settings for how a macro's results are handled: an expression, a result group, a mode
 * and a type, each stored in a private field behind a property tagged with the field type it is
 * saved as. The constructor also creates a child container named "Triggers", which the Triggers
 * property later finds by that name. The initialize, handle and raise methods have empty bodies,
 * so calling them changes no state.
 */
using System.ComponentModel;

using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Commands;

namespace Welvoro.Comm.Guids
{
  /// <summary>
  /// Communication class for the results handling of a macro.
  /// </summary>
  public class MacroResultsComm : DocumentComm, IMacroResultsComm
  {
    #region Fields

    private string m_expression;
    private string m_resultGroup;
    private MacroResultsMode m_resultsMode;
    /// <summary>
    /// ResultsType starts as RunPostTriggers rather than the enum's zero value, and keeps it until
    /// a caller sets another.
    /// </summary>
    private MacroResultsType m_resultsType = MacroResultsType.RunPostTriggers;
    /// <summary>
    /// The depth of event handling calls.
    /// </summary>
    private int m_eventDepth;

    #endregion

    #region Constructors

    /// <summary>
    /// Initializes a new instance of the macro results communication class.
    /// </summary>
    public MacroResultsComm() : base()
    {
      // The child must be added under exactly "Triggers", because the Triggers property looks it
      // up by that same string.
      Add(new SimpleContainerComm() { Name = "Triggers" });
    }

    #endregion

    #region Public Properties

    [Category("MacroResults")]
    [Description("")]
    [StateProperty(FieldTypes.Text)]
    public string Expression
    {
      get { return m_expression; }
      set { m_expression = value; }
    }

    [Category("MacroResults")]
    [Description("")]
    [StateProperty(FieldTypes.String50)]
    public string MacroResultGroup
    {
      get { return m_resultGroup; }
      set { m_resultGroup = value; }
    }

    [Category("MacroResults")]
    [Description("")]
    [StateProperty(FieldTypes.String50)]
    public MacroResultsMode ResultsMode
    {
      get { return m_resultsMode; }
      set { m_resultsMode = value; }
    }

    [Category("MacroResults")]
    [Description("")]
    [StateProperty(FieldTypes.String50)]
    public MacroResultsType ResultsType
    {
      get { return m_resultsType; }
      set { m_resultsType = value; }
    }

    public IContainerComm Triggers
    {
      // Fetches the child by name and casts it, so a child of another type stored under "Triggers"
      // would fail the cast.
      get { return (IContainerComm)this["Triggers"]; }
    }

    /// <summary>
    /// The depth of event handling calls.
    /// </summary>
    [Category("MacroResults")]
    [Description("The depth of event handling calls.")]
    public virtual int EventHandlingDepth
    {
      // Unlike the four settings above, this value carries no StateProperty attribute.
      get { return m_eventDepth; }
      set { m_eventDepth = value; }
    }

    #endregion

    #region Interface Methods

    /// <summary>
    /// Empty body: initializing adds nothing beyond the Triggers container made in the constructor.
    /// </summary>
    public void InitializeMacroResults(ICommContext context)
    {
    }

    public void HandleCommandEvent(Base.ICommBase sender, CommandEventArgs args)
    {
    }
    public void RaiseEvent(ICommBase sender, CommandEventArgs args)
    {
    }

    #endregion
  }
}
