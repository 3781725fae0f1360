using Welvoro.Comm.Utils;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Graphics.Interfaces;
using Welvoro.Comm.Gui;
using System.Security.Cryptography;

namespace Welvoro.CoolSim.Scripts
{
	public partial class TileRowEditorRefresh : CompiledScriptEntry
	{
		/// <summary>
		/// Public parameterless constructor; it sets no state of its own.
		/// </summary>
		public TileRowEditorRefresh()
		{
		}
	}
}
