using Welvoro.Comm;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Utils;

namespace Welvoro.CoolSim.Scripts
{
    /// <summary>
    /// This part adds no members; CanRun and DoWork stand in the other parts of the class.
    /// </summary>
    public partial class GrillEditorRefresh : CompiledScriptEntry
    {
    }
}
