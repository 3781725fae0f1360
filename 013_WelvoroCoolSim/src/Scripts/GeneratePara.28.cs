using Welvoro.Comm.Context;
using Welvoro.Comm.Utils;

namespace Welvoro.CoolSim.Scripts {
	public partial class GeneratePara : CompiledScriptEntry {
	}
}
