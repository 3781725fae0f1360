/*
 * Handles the "MarkMessagesAsRead" command. doAction looks up the object by id and proceeds only
 * if it is an IMessageComm. It then finds the "MessageTable" view spec under the application's
 * "MessageView" spec system and marks all messages in that table as read.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Gui.Actions;


namespace Welvoro.CoolSim.Actions
{
    public class ActionMarkMessagesAsRead : ActionGuiCommand
    {
        #region Constuctors
        public ActionMarkMessagesAsRead()
        {
            m_commandKey = "MarkMessagesAsRead";
        }
        #endregion

        #region Public Methods

        public override bool IsMatch(CommandEventArgs args)
        {
            if (args.CommandName == "MarkMessagesAsRead")
            {
                return true;
            }

            return false;
        }

        #endregion

        #region Protected Methods

        protected override void doAction(string objectId, string viewSpecId, ICommBase caller, CommandEventArgs args)
        {
            // The found message object only gates the call; the table update itself does not use
            // it.
            if (FindObject<ICommBase>(objectId, args.Context) is IMessageComm messageComm)
            {
                ((IContainerComm)(IGuiSpecSystem)((IContainerComm)args.Context.CurrentApplication)["MessageView"]).GetCommChildByName<MessageTableViewSpec>("MessageTable", true).MarkAllMessagesAsRead(args.Context);
            }
        }

        #endregion
    }
}
