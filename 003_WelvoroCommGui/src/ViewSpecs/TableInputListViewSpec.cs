/*
 * Table view spec built on TableSpecialViewSpec that clears m_skipInitialize and sets
 * m_skipRefresh in its constructor. RebuildRows re-runs spec initialization, control
 * initialization and rebuild on the inherited table, in that order. The other overrides only
 * delegate to the base.
 */
using System.Windows.Forms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Gui.Interfaces;

namespace Welvoro.Comm.Gui.ViewSpecs
{
  public class TableInputListViewSpec : TableSpecialViewSpec
  {
    public TableInputListViewSpec()
    {
      m_skipInitialize = false;
      m_skipRefresh = true;
    }

    #region Overrides
    #region Spec interface
    protected override void buildSpec(ICommContext context)
    {
      base.buildSpec(context);
    }

    public void RebuildRows(ICommContext context)
    {
      // Order matters: the spec is initialized before its control, and both before Rebuild. Each
      // step recurses into the table's children.
      m_table.InitializeSpec(context, true);
      m_table.InitializeControl(context, true);
      m_table.Rebuild(context, true);
    }

    protected override void refreshValues(ICommContext context)
    {
      base.refreshValues(context);
    }
    #endregion Spec interface
    #endregion Overrides

    #region Communication interface

    #region Command handling
    public override void HandleCommandEvent(ICommBase sender, CommandEventArgs args)
    {
      base.HandleCommandEvent(sender, args);
    }
    #endregion Command handling
    #endregion Communication interface
  }
}
