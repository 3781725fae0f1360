/*
 * Describes a context menu view: its screen position, its menu type, and a manual flag.
 */
using System.Drawing;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;

namespace Welvoro.Comm.Gui.Interfaces
{
	public interface IContextMenuViewSpec : IViewSpec
	{
		Point Position { get; set; }
		bool Manual { get; set; }
		ContextMenuType MenuType { get; set; }
	}
}
