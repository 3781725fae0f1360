using System.Windows.Forms;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.CoolSimRSFLib.RSFTables;
using Welvoro;
using Welvoro.Comm.Math.Interfaces;
using Welvoro.Comm.Utils;
using Welvoro.CoolSim.Scripts;
using Welvoro.Comm.Utils;
namespace Welvoro.CoolSim.Scripts
{
	public partial class CracEditorRefresh : Welvoro.Comm.Utils.CompiledScriptEntry
	{
		/// <summary>
		/// Parameterless constructor is required because the script is created by its registered
		/// name "CracEditorRefresh" without arguments.
		/// </summary>
		public CracEditorRefresh ( ) : base ( )
		{
		}
	}
} //end of root namespace
