using Ai.Utils;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Specs;
using CommBase = Welvoro.Comm.Base.CommBase;
using Interpreter= Welvoro.Comm.Events.Interpreter;
using ControlTypes = Welvoro.Comm.Gui.Interfaces.ControlTypes;
using LeafNodeCommBase = Welvoro.Comm.Base.LeafNodeCommBase;

using Welvoro.Comm.Gui.Forms;
using Welvoro.Comm.Defaults;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Gui.ViewSpecs.Forms;
using Welvoro.Comm.Domino;
using Welvoro.Comm.Gui.Controls;
using Welvoro.Comm.Talritia.Settings;
using Welvoro.Comm.Talritia.Settings.Controls.List;
using WinApiProxy = Welvoro.Comm.Talritia.Settings.Forms;
using Welvoro.Comm.Manager;
using Welvoro.Comm.Utils;
using CBControls = Welvoro.Comm.Talritia.Settings.Controls;
using Welvoro.Comm.Extensions;

namespace Welvoro.Comm.Gui.ViewSpecs
{
  public partial class GuiAnalyzerViewSpec : StandardFormViewSpec
  {
  }

}
