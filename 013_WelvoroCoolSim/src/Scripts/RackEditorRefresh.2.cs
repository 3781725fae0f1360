using System;
using System.Linq;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Graphics.CoupledWithWinForms;
using Welvoro.Comm.Graphics.Utils;
using Welvoro.Comm.Gui.PropertyGrid;
using Welvoro.Comm.Utils;

using Welvoro.CoolSim.Scripts;
namespace Welvoro.CoolSim.Scripts {
public partial class RackEditorRefresh: CompiledScriptEntry
{
	/// <summary>
	/// Builds "1,2,3" for count 3; count 0 gives an empty string, negative count throws
	/// ArgumentOutOfRangeException.
	/// </summary>
	static string Numbered(int count)
	{
		return String.Join(",",Enumerable.Range(1,count).Select(Py.Str));
	}
} // class RackEditorRefresh
}
