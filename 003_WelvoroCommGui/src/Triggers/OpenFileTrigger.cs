/*
 * A trigger for "Open" commands that carry a "Status" entry. When the status is OpenSuccess, it
 * rebuilds the caller's view against the command's context, and any other status does nothing.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Gui.Actions;
using Welvoro.Comm.Gui.Interfaces;
using System.Collections.Generic;

namespace Welvoro.Comm.Gui.Triggers
{
    public class OpenFileTrigger: ActionPathPropertyApply
    {
        #region Constructor
        public OpenFileTrigger()
        {
            CommandKey = "Open";
        }
        #endregion Constructor

        #region Overrides
        public override bool IsMatch(CommandEventArgs args)
        {
            if (args.CommandName == CommandKey && args.Data != null && args.Data.ContainsKey("Status"))
            {
                return true;
            }
            return false;
        }

        /// <summary>
        /// This overrides Run directly, not the run hook, and repeats the Data and key checks from
        /// IsMatch.
        /// </summary>
        public override void Run(ICommBase caller, CommandEventArgs args)
        {
            Dictionary<string, object> dict = args.Data;
            if (dict != null)
            {
                if (dict.ContainsKey("Status"))
                {
                    Welvoro.Comm.Commands.OpenStatus status = (Welvoro.Comm.Commands.OpenStatus)dict["Status"];
                    if (status == OpenStatus.OpenSuccess)
                    {
                        // The cast happens only on success, so a caller that isn't an IViewSpec
                        // passes for other statuses but throws InvalidCastException on
                        // OpenSuccess. A null caller gets past the cast and fails at Rebuild.
                        IViewSpec spec = (IViewSpec) caller;
                        spec.Rebuild(args.Context, true);
                    }
                }
            }
        }
        #endregion Overrides
    }
}
