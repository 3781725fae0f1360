using Welvoro.Comm;
using Welvoro.Comm.Context;
using Welvoro.Comm.Control;
using Welvoro.Comm.Data;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Utils;

namespace Welvoro.CoolSim.Scripts
{
    /// <summary>
    /// The class adds no members, so all its behaviour comes from CompiledScriptEntry.
    /// </summary>
    [CompiledScript("GrillEditorRefresh")]
    public class GrillEditorRefresh : CompiledScriptEntry
    {
    }
}
