/*
 * Keeps the application's messages and turns common events into them. The Add helpers each build a
 * MessageComm with a fixed key and priority, fill its name and description, and pass it to Add.
 * Add stores the message and, outside an archive, raises a targeted MessageAdded command for
 * error-class keys. Whether that event asks to notify the user depends on comparing the message
 * priority with NotifyPriorityThreshold. LoadItems also drains the application's startup messages
 * into the library.
 */
using System;
using System.Collections.Generic;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Guids;
using Welvoro.Comm.Utils;

namespace Welvoro.Comm.Extensions
{
    // ////////////////////////////////////////////////////
    //! @brief  Provides basic controller for MessageComm
    // ////////////////////////////////////////////////////

    public class MessageLibrary : ApplicationLibraryComm<IMessageComm>
    {
        /// <summary>
        /// Priorities at or above this value, 8 by default, set NotifyUser on the MessageAdded
        /// event. AddException (10) and AddError (8) reach it; AddLightException (2) and
        /// AddLightError (1) do not.
        /// </summary>
        private int m_notifyPriorityThreshold = 8;

        [StateProperty(FieldTypes.Integer)]
        public virtual int NotifyPriorityThreshold
        {
            get => m_notifyPriorityThreshold;
            set => m_notifyPriorityThreshold = value;
        }

        [LaunchableMethod("Messages")]
        public override void LoadItems(ICommContext context)
        {
            base.LoadItems(context);

            //
            // Add to the messages for readout
            //

            foreach (var message in context.CurrentApplication.StartupMessages)
                Add(message);

            // Clearing after copying means the startup messages are added only by the first load
            // that sees them.
            context.CurrentApplication.StartupMessages.Clear();
        }

        [LaunchableMethod("Messages")]
        public IMessageComm AddLightException(
                Exception e,
                ICommContext context)
        {
            // Priority 2 keeps a light exception below the default notify threshold.
            return AddException(e, "", 2, context);
        }

        [LaunchableMethod("Messages")]
        public IMessageComm AddException(
                Exception e,
                ICommContext context)
        {
            return AddException(e, "", context);
        }

        [LaunchableMethod("Messages")]
        public IMessageComm AddException(
                Exception e,
                string more,
                ICommContext context)
        {
            // Priority 10 meets the default threshold, so a full exception asks to notify the
            // user.
            return AddException(e, more, 10, context);
        }

        [LaunchableMethod("Messages")]
        public IMessageComm AddException(
                Exception e,
                string more,
                int priority,
                ICommContext context)
        {
            string originatorInfo = string.Empty;

            IMessageComm messageComm = MessageComm.CreateNewMessage(
                MessageKey.Error, more, originatorInfo, priority);

            messageComm.Name = "Exception";
            // Exception text is XML-escaped and each newline gets a <br/> before it, so the
            // description can be shown as markup.
            messageComm.Description = e.Message.EscapeXML().Replace("\n", "<br/>\n");

            // DebugInfo stays null when there is no stack trace. The inner-exception text appended
            // below still works, since concatenating null with a string yields the string.
            if (e.StackTrace != null)
                messageComm.DebugInfo = e.StackTrace.EscapeXML().Replace("\n", "<br/>\n");

            // The inner exception's stack trace may be null if it was never thrown.
            if (e.InnerException != null)
                messageComm.DebugInfo += "<br/><br/>\n\n" +
                    e.InnerException.Message.EscapeXML().Replace("\n", "<br/>\n") +
                    "<br/>\n" + (e.InnerException.StackTrace ?? string.Empty).EscapeXML().Replace("\n", "<br/>\n");

            // The caller's extra text, already in Message, is followed by a rule and then the
            // escaped context dump built from its cache keys.
            messageComm.Message += "<br/><br/>\n\n<hr/><br/><br/>\n\n" +
                context.ToStringUseCacheKeys().EscapeXML().Replace("\n", "<br/>\n");

            Add(messageComm);

            return messageComm;
        }

        [LaunchableMethod("Messages")]
        public IMessageComm AddInformation(string name, string info,
            int threshold, ICommContext context)
        {
            string originatorInfo = string.Empty;

            // Information uses the caller's threshold argument as the message priority, but its
            // Notice key never raises MessageAdded.
            IMessageComm messageComm = MessageComm.CreateNewMessage(
                MessageKey.Notice, info, originatorInfo, threshold);

            messageComm.Name        = name;
            messageComm.Description = info;
            Add(messageComm);
            return messageComm;
        }

        [LaunchableMethod("Messages")]
        public IMessageComm AddWarning(string name, string warn,
            ICommContext context)
        {
            string originatorInfo = string.Empty;

            IMessageComm messageComm = MessageComm.CreateNewMessage(
                MessageKey.Warning, warn,
                originatorInfo, 5);

            messageComm.Name        = name;
            messageComm.Description = warn;
            Add(messageComm);
            return messageComm;
        }

        [LaunchableMethod("Messages")]
        public IMessageComm AddError(string name, string error,
            ICommContext context)
        {
            string originatorInfo = string.Empty;

            IMessageComm messageComm = MessageComm.CreateNewMessage(
                MessageKey.Error, error,
                originatorInfo, 8);

            messageComm.Name        = name;
            messageComm.Description = error;
            Add(messageComm);
            return messageComm;
        }

        [LaunchableMethod("Messages")]
        public IMessageComm AddLightError(string name, string error,
            ICommContext context)
        {
            string originatorInfo = string.Empty;

            IMessageComm messageComm = MessageComm.CreateNewMessage(
                MessageKey.Error, error,
                originatorInfo, 1);

            messageComm.Name        = name;
            messageComm.Description = error;
            Add(messageComm);
            return messageComm;
        }

        [LaunchableMethod("Messages")]
        public override void Add(ICommBase itemComm, int insertAt)
        {
            // Items the library refuses are dropped silently, before any event is raised.
            if (!CanAddObject(itemComm))
                return;

            base.Add(itemComm, insertAt);

            if (!IsArchive)
            {
                IMessageComm message = (IMessageComm)itemComm;
                // Only Error, InternalError and SevereError keys raise the event; Notice and
                // Warning messages are stored silently.
                if (message.Key == MessageKey.Error ||
                        message.Key == MessageKey.InternalError ||
                        message.Key == MessageKey.SevereError)
                {
                    Dictionary<string, object> _data =
                        new Dictionary<string, object>();
                    _data["MessageId"] = message.GUID;
                    _data["NotifyUser"] =
                        (message.Priority >= this.NotifyPriorityThreshold);

                    // The library's Parent must be an IApplicationComm, or this cast throws after
                    // the message is already stored.
                    ICommContext context = ((IApplicationComm)Parent).Session.CurrentContext;
                    // The command is targeted at the builder's result for this library and carries
                    // the message GUID and the NotifyUser decision.
                    CommandEventArgs args = new CommandEventArgs("MessageAdded",
                        CommUtilities.BuildTarget(this, "MessageAdded", context),
                        context, _data, "", CommandMode.Targeted);

                    args.Context.CurrentApplication.Session.Commands.SendCommandEvent(
                        this, args);
                }
            }
        }
    }
}
