/*
 * Contract for GUI action commands: view spec path, label, run-copy target, priority weight,
 * matching properties, and view spec lookup.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;

namespace Welvoro.Comm.Gui.Interfaces {
	public interface IActionGuiCommand : ICommandBase{
		string ViewSpecPath { get; set; }
		string FriendlyLabel { get; set; }
		string CopyRunTo { get; set; }
        int PriorityWeight{ get; set; }
        string MatchingProperties { get; set; }

        IViewSpec GetViewSpec( ICommContext context);
	}
}
