/*
 * Dispatches command events to listeners grouped by a group name. Each group has its own queue of
 * packed arguments. SendCommand packs the arguments and enqueues them on the group named in the
 * packet. ReceiveCommand takes one packet off a group's queue, rebuilds the arguments, resolves
 * the sender and calls every listener in that group. ReceiveCommandDirect skips the queue
 * entirely. A group's queue exists only after a listener has registered for that group.
 */
using System;
using System.Collections.Generic;

using Welvoro.Comm.Containers;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Context;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Base;

namespace Welvoro.Comm.Commands
{
    public class CommandGroup : DocumentComm, ICommandGroup
    {
        private List<ICommandHandler> m_commandListeners;
        private Dictionary<string, List<ICommandHandler>> m_groupMap;

        private Dictionary<string, Queue<ArgPacket>> m_queue;

        public CommandGroup()
        {
            m_queue = new Dictionary<string, Queue<ArgPacket>>();
            m_commandListeners = new List<ICommandHandler>();
            m_groupMap = new Dictionary<string, List<ICommandHandler>>();
        }

        public void RegisterCommandListener(ICommandHandler command)
        {
            RegisterCommandListener(command, string.Empty);
        }

        public void RegisterCommandListener(ICommandHandler command, string group)
        {
            // A listener belongs to at most one group: registering it again, even under another
            // group, is ignored.
            if (!m_commandListeners.Contains(command))
            {
                m_commandListeners.Add(command);

                if (!m_groupMap.ContainsKey(group))
                {
                    m_groupMap[group] = new List<ICommandHandler>();
                }
                m_groupMap[group].Add(command);
                if (!m_queue.ContainsKey(group))
                {
                    // Registering the first listener of a group also creates that group's queue,
                    // which SendPacket depends on.
                    m_queue.Add(group, new Queue<ArgPacket>());
                }
            }
        }

        public void DetachAllCommandListeners()
        {
            m_queue.Clear();
            m_groupMap.Clear();
            m_commandListeners.Clear();
        }

        public List<ICommandHandler> GetCommandListeners(string group)
        {
            if (!m_groupMap.ContainsKey(group))
            {
                return new List<ICommandHandler>();
            }

            return m_groupMap[group];
        }

        public void SendCommand(ICommBase sender, CommandEventArgs args)
        {
            ArgPacket packed = args.ToArgPacked();
            // The sender travels as a path from its last GUID, and ReceiveCommand resolves it back
            // to an object.
            packed.Sender = (new GuidPath(sender)).GetPathFromLastGuid();

            SendPacket(packed);
        }

        /// <summary>
        /// Process a command from the queue.
        /// </summary>
        /// <returns>True if a command was processed.</returns>
        public bool ReceiveCommand(string group)
        {
            // The timeout argument is passed along, but ReceivePacket returns at once when the
            // queue is empty.
            ArgPacket packed = ReceivePacket(group, 0.5);
            if (packed != null)
            {
                CommandEventArgs args = new CommandEventArgs(packed);
                ICommBase commSender = null;

                List<ICommBase> matches = SearchManager.Instance.PathSearch(packed.Sender, args.Context);
                if (matches.Count > 0)
                {
                    // When the path matches several objects the first one is taken. With no match,
                    // handlers get a null sender.
                    commSender = matches[0];
                }

                // The loop walks a copy of the group's list, so a handler may register listeners
                // during dispatch without breaking it; new listeners get only later packets.
                foreach (ICommandHandler handler in new List<ICommandHandler>(m_groupMap[group]))
                {
                    handler.EventHandlingDepth++;
                    handler.HandleCommandEvent(commSender, args);
                    handler.EventHandlingDepth--;
                }

                return true;
            }

            return false;
        }

        public void ReceiveCommandDirect(string group, ICommBase sender, CommandEventArgs args)
        {

            // An unknown group is ignored rather than throwing.
            if (!m_groupMap.ContainsKey(group))
            {
                return;
            }

            foreach (ICommandHandler handler in new List<ICommandHandler>(m_groupMap[group]))
            {
                handler.EventHandlingDepth++;
                handler.HandleCommandEvent(sender, args);
                handler.EventHandlingDepth--;
            }
        }

        protected override void closeOut(ICommContext context)
        {
            base.closeOut(context);
            // Detaching also clears the queues, so packets still pending are dropped when the
            // group closes.
            DetachAllCommandListeners();
        }

        public void SendPacket(ArgPacket packet)
        {
            // The packet's group must already have a queue, or the dictionary lookup throws.
            m_queue[packet.Group].Enqueue(packet);
        }

        public ArgPacket ReceivePacket(string group, double timeout)
        {
            if (!m_queue.ContainsKey(group) || m_queue[group].Count == 0)
            {
                return null;
            }

            return m_queue[group].Dequeue();
        }

        public void FlushQueue(string group)
        {
            while (ReceiveCommand(group)) ;
        }
    }
}
