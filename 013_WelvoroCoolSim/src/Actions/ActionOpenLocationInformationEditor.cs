/*
 * Loads the LocationInformation form for the current context; run calls doAction directly with
 * empty ids, which are ignored.
 */
using Welvoro.Comm.Gui.Actions;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.CoolSim.Forms;

namespace Welvoro.CoolSim.Actions
{
    public class ActionOpenLocationInformationEditor : ActionGuiCommand
    {
        public ActionOpenLocationInformationEditor() : base()
        {
            // The command key "LocationInformation" is what identifies this action.
            this.m_commandKey = "LocationInformation";
        }

        protected override void run(ICommBase caller, CommandEventArgs args)
        {
            this.doAction(string.Empty, string.Empty, caller, args);
        }

        protected override void doAction(string objectId, string viewSpecId, ICommBase caller, CommandEventArgs args)
        {
            LocationInformation loc = new LocationInformation(args.Context);
            loc.Load();
        }
    }
}
