using Welvoro.Comm.Utils;

namespace Welvoro.CoolSim.Scripts
{
  public partial class PDUEditorApply: CompiledScriptEntry
  {
    /// <summary>
    /// Public and parameterless; this class adds no state of its own.
    /// </summary>
    public PDUEditorApply ()
    {
    }
  }
}
