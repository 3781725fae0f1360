namespace Welvoro.Comm.Gui.Interfaces
{
	/// <summary>
	/// View that analyzes the GUI around it, for debugging.
	/// </summary>
	public interface IGuiAnalyzer
	{
	}
}
