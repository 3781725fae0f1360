using Welvoro.Comm.Utils;

namespace Welvoro.CoolSim.Scripts
{
	public partial class CracEditorApply : CompiledScriptEntry
	{
	}
}
