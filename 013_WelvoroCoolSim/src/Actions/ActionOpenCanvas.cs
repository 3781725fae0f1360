/*
 * Opens a new _2DCanvas form without blocking each time the command runs. run passes empty ids to
 * doAction, which ignores them and creates a separate form on every call.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Gui.Actions;
using Welvoro.Comm.Gui.Singletons;
using Welvoro.CoolSim.Comms;
using Welvoro.CoolSim.Forms;

namespace Welvoro.CoolSim.Actions
{
    internal class ActionOpenCanvas : ActionGuiCommand
    {
        protected override void run(ICommBase caller, CommandEventArgs args)
        {
            doAction(string.Empty, string.Empty, caller, args);
        }

        protected override void doAction(string objectId, string viewSpecId, ICommBase caller, CommandEventArgs args)
        {
            _2DCanvas canvasForm = new _2DCanvas();

            canvasForm.Show();
        }
    }
}
