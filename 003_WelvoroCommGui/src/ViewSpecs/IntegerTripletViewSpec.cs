
/*
 * Atom view holding a CBTriplet of three ints, shown with the IntegerTriplet control type.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Specs;
using CommBase = Welvoro.Comm.Base.CommBase;
using ControlTypes = Welvoro.Comm.Gui.Interfaces.ControlTypes;

namespace Welvoro.Comm.Gui.ViewSpecs
{
  public partial class IntegerTripletViewSpec : AtomViewSpec<CBTriplet<int, int, int>>
  {
    public IntegerTripletViewSpec()
    {
      m_type = ControlTypes.IntegerTriplet;
    }
  }
}
