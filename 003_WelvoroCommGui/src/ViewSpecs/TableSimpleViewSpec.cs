/*
 * Table built on TableBaseViewSpec whose buildSpec does nothing and does not call the base build.
 * Its contents therefore come only from the table methods it inherits, such as AddHeaderLabels and
 * AddViewSpecRow. Initialization, rebuild and command handling only delegate to the base class.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Gui.Interfaces;

namespace Welvoro.Comm.Gui.ViewSpecs
{
  public class TableSimpleViewSpec : TableBaseViewSpec
  {
    #region Initialize
    /// <summary>
    /// InitializeSpec
    /// </summary>
    /// <param name="context"></param>
    public override void InitializeSpec(ICommContext context, bool recurse)
    {
      
      base.InitializeSpec(context, recurse);           
    }

    /// <summary>
    /// Rebuild
    /// 
    /// </summary>
    /// <param name="context"></param>
    public override void Rebuild(ICommContext context, bool recurse)
    {
      
      base.Rebuild(context, recurse);
    }
    #endregion Initialize
    #region Overrides
    #region Spec interface
    /// <summary>
    /// Leaving out the call to base.buildSpec skips whatever the base would build here.
    /// </summary>
    protected override void buildSpec(ICommContext context)
    {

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
