using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Gui.Interfaces;

namespace Welvoro.Comm.Gui.ViewSpecs
{
  /// <summary>
  /// A node view spec that only sets its control type to StatusStrip.
  /// </summary>
  public class StatusStripViewSpec : NodeViewSpec
  {
    public StatusStripViewSpec()
      : base()
    {
      m_type = ControlTypes.StatusStrip;
    }

    /// <summary>
    /// The text a status label shows when it has nothing to say: one blank, so the label keeps
    /// its height.
    /// </summary>
    public virtual string EmptyText
    {
      get { return " "; }
    }
  }
}
