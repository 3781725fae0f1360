namespace Welvoro.CoolSim.Scripts
{
	/// <summary>
	/// A simple compiled script to refresh the parent editor
	/// </summary>
	public partial class AdvPostProcessingEditorRefresh : Welvoro.Comm.Utils.CompiledScriptEntry
	{
		/// <summary>
		/// Parameterless and empty, so construction does only what the base constructor does.
		/// </summary>
		public AdvPostProcessingEditorRefresh()
		{
		}
	}
}
