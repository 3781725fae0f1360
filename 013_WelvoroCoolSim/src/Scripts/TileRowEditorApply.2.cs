using System.Windows;
using System.Windows.Controls;
using Welvoro.Comm;
using Welvoro.Comm.Graphics;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.Forms;
using Welvoro.Comm.Utils;
using Welvoro.CoolSim;
using Welvoro.RSFLib;
using Welvoro.RSFLib.Rsf.CoolSimTagFields;
using Welvoro.Graphics.Interfaces;

namespace Welvoro.CoolSim.Scripts
{
	public partial class TileRowEditorApply : CompiledScriptEntry
	{
	}
}
