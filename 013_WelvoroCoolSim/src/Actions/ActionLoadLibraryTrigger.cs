/*
 * Matches the "OpenLibrary" command and, once the command data reports OpenStatus.OpenEnd,
 * refreshes the caller's values before the base run. The caller must be an IViewSpec when that
 * status arrives, since the cast throws otherwise.
 */
using System.Collections.Generic;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.Actions;

namespace Welvoro.CoolSim.Actions
{
	public class ActionLoadLibraryTrigger : ActionGuiCommand
	{
		public override bool IsMatch(CommandEventArgs args)
		{
            if(args.CommandName == "OpenLibrary")
            {
                return true;
            }
            return false;
		}

        protected override void run(ICommBase caller, CommandEventArgs args)
        {
            Dictionary<string, object> data = args.Data;
            // If Data is null or has no "Status" key, only the base run happens.
            if (data != null && data.ContainsKey("Status")) 
            {
                if((OpenStatus)data["Status"] == OpenStatus.OpenEnd)
                {
                    ((IViewSpec)caller).RefreshValues(args.Context, false);
                }
	        }

			base.run(caller, args);
        }
	}
}
