/*
 * Extends the GUI command contract with target paths, trigger commands, and lookup of one or all
 * targets from event arguments.
 */
using System.Collections.Generic;

using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;

namespace Welvoro.Comm.Gui.Interfaces {
	public interface IActionPath : IActionGuiCommand {
		string TargetPaths { get; set; }
		string TriggerCommands { get; set; }
		ICommBase GetTarget( CommandEventArgs args);
		List<ICommBase> GetTargets( CommandEventArgs args);
	}
}
