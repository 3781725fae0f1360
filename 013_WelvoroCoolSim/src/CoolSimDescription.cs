/*
 * Defines a class adding no members to its base and interface.
 */
using Welvoro.Comm.Extensions;

namespace Welvoro.CoolSim
{
	public class CoolSimDescription : RootDocumentDataSignatory, Welvoro.CoolSim.Interfaces.ICoolSimDescription
	{
		/// <summary>
		/// Runs only the base's parameterless constructor.
		/// </summary>
		public CoolSimDescription()
		{
		}
	}
}
