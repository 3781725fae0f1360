using Welvoro.Comm.Utils;

namespace Welvoro.CoolSim.Scripts
{
  [CompiledScript("SupplementalCoolerEditorValidate")]
  public partial class SupplementalCoolerEditorValidate : CompiledScriptEntry
  {
  }
}
