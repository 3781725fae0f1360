/*
 * Grid layout view spec whose buildSpec starts a fresh, empty label list before the base build
 * runs. Its command handling and value refresh only delegate to GridLayoutViewSpec.
 */
using System.Collections.Generic;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Gui.Interfaces;

namespace Welvoro.Comm.Gui.ViewSpecs
{
  public class StatusListingViewSpec : GridLayoutViewSpec
  {
    private StringViewSpec m_htmlView;
    private List<LabelViewSpec> m_labels;

    public StatusListingViewSpec()
    {
    }

    #region Communication interface

    #region Command handling
    public override void HandleCommandEvent(ICommBase sender, CommandEventArgs args)
    {
      base.HandleCommandEvent(sender, args);
    }
    #endregion Command handling
    #endregion Communication interface

    #region Overrides
    protected override void buildSpec(ICommContext context)
    {
      // Replaced on every build, so labels from an earlier build are dropped.
      m_labels = new List<LabelViewSpec>();
      base.buildSpec(context);
    }

    protected override void refreshValues(ICommContext context)
    {
      base.refreshValues(context);
    }
    #endregion Overrides
  }
}
