/*
 * Shows a message in the application's message table when a "ViewMessage" command arrives.
 * doAction resolves the target object by id and continues only if it implements IMessageComm. It
 * then goes from the current application to its "MessageView" child, and from there to the
 * "MessageTable" view spec, which displays the message.
 */
using Welvoro;
using Welvoro.Comm;
using Welvoro.Comm.Base;

using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Gui.Actions;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Gui.Interfaces;

using Welvoro.CoolSim.Actions;

namespace Welvoro.CoolSim.Actions
{
    // ----------------------------------------------------------------------------------------
    //   ActionViewMessage
    // ----------------------------------------------------------------------------------------
    public class ActionViewMessage : ActionGuiCommand
    {
        // --------------------
        //   ActionViewMessage:Constructor
        // --------------------
        #region ActionViewMessage:Constructor
        public ActionViewMessage() : base()
        {
            // IsMatch tests only the name, so this action also accepts commands that are already
            // marked as handled.
            m_commandKey = "ViewMessage";
        }
        #endregion

        // ------------------------------------------------
        //   IsMatch
        // ------------------------------------------------
        #region IsMatch
        public override bool IsMatch(CommandEventArgs args)
        {
            // Match the command name
            if (args.CommandName == "ViewMessage") return true;
            // No Match
            return false;
        }
        #endregion
        #region doAction
        protected override void doAction(string objectId, string viewSpecId, ICommBase caller, CommandEventArgs args)
        {
            ICommBase comm = FindObject<ICommBase>(objectId, args.Context);
            // Objects of any other type fall through and nothing is shown. The casts in the chain
            // below throw InvalidCastException if the application or its "MessageView" child is of
            // another type.
            if (comm is IMessageComm)
            {
                ((IContainerComm)(IGuiSpecSystem)((IContainerComm)args.Context.CurrentApplication)["MessageView"]).
                    GetCommChildByName<MessageTableViewSpec>("MessageTable", true).
                    DisplayMessage((IMessageComm)comm, args.Context);
            }
            
        }
        #endregion
    }
}
