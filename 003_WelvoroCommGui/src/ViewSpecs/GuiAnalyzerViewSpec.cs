using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Specs;
using CommBase = Welvoro.Comm.Base.CommBase;
using ControlTypes = Welvoro.Comm.Gui.Interfaces.ControlTypes;

using Welvoro.Comm.Gui.Forms;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Extensions;

namespace Welvoro.Comm.Gui.ViewSpecs
{
  public partial class GuiAnalyzerViewSpec : StandardFormViewSpec
  {
  }

}
