using Welvoro.Comm.Utils;

namespace Welvoro.CoolSim.Scripts
{
	public partial class BlockEditorRefresh : CompiledScriptEntry
	{
		/// <summary>
		/// Parameterless constructor, so the host can create the entry without arguments.
		/// </summary>
		public BlockEditorRefresh()
		{
		}
	}
}
