using Welvoro.Comm.Utils;

namespace Welvoro.CoolSim.Scripts
{
	[CompiledScript("CracEditorApply")]
	public partial class CracEditorApply : CompiledScriptEntry
	{
	}
}
