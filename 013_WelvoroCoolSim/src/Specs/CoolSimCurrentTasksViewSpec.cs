/*
 * A bordered group view whose refresh first runs the overridable RegenerateTaskList hook and then
 * the base refresh; "Refresh" commands are dropped instead of reaching the base handler.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Gui.ViewSpecs;

namespace Welvoro.CoolSim.Specs
{
	public class CoolSimCurrentTasksViewSpec : GroupViewSpec
	{
		public CoolSimCurrentTasksViewSpec()
			: base()
		{
			ShowBorder = true;
		}

		public override void HandleCommandEvent(ICommBase sender, Comm.Commands.CommandEventArgs args)
		{
			if (args.CommandName != "Refresh")
				base.HandleCommandEvent(sender, args);
		}

		public virtual void RegenerateTaskList(ICommContext context) { }

		protected override void refreshValues(ICommContext context)
		{
			RegenerateTaskList(context);
			base.refreshValues(context);
		}
	}
}
