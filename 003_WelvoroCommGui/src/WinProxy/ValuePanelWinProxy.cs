using Welvoro.Comm.Base;
using Welvoro.Comm.Events;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Interfaces;
using DynamicTypeDescValue;

namespace Welvoro.Comm.Gui.WinProxy
{
    public partial class ValuePanelWinProxy : PanelWinProxy, IValue
    {
    }
}
