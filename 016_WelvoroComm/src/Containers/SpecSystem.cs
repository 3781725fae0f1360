/*
 * Dispatches command events to registered handlers and keeps a lookup of handlers that can be
 * reached by GUID. InitializeSystem adds this group to the parent application's session commands
 * and registers it as a listener, and RaiseEvent sends events out through that same session.
 * HandleCommandEvent sends Targeted and Isolated events to the cache in m_targetedMap and sends
 * every other event to each handler in m_eventHandlers. Each handler's EventHandlingDepth is
 * raised by one for the length of its call. GetChildFromPath walks or builds a tree of child
 * containers from a dotted path.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Utils;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Context;

namespace Welvoro.Comm.Containers
{
    public class SpecSystem : CommandGroup, ISpecSystem
    {

        /// <summary>
        /// Handlers for broadcast events, in registration order; guarded by m_lock in
        /// AddEventHandler, RemoveEventHandler and HandleCommandEvent.
        /// </summary>
        private List<IBasicCommandHandler> m_eventHandlers = null;
        /// <summary>
        /// Keys are GUIDs or guid paths. HandleTargetedEvent only checks membership here and then
        /// resolves the handler again through PathComm.GetFromGUID.
        /// </summary>
        private Dictionary<string, IBasicCommandHandler> m_targetedMap = null;
        /// <summary>
        /// Gets or sets the event handling depth.
        /// </summary>
        /// <value>
        /// The event handling depth.
        /// </value>
        [Category("SpecSystem")]
        [Description("The depth of event handling calls.")]
        public virtual int EventHandlingDepth
        {
            get
            {
                return m_eventDepth;
            }
            set
            {
                m_eventDepth = value;
            }
        }

        private int m_eventDepth;

        /// <summary>
        /// Initializes a new instance of the <see cref="SpecSystem"/> class.
        /// </summary>
        public SpecSystem()
        {
            // Creates the object that the add, remove and dispatch methods lock on.
            m_lock = new object();
            m_eventHandlers = new List<IBasicCommandHandler>();
            m_targetedMap = new Dictionary<string, IBasicCommandHandler>(); ;
        }

        [LaunchableMethod("System")]
        public virtual void InitializeSystem(ICommContext context)
        {

            ((IApplicationComm)Parent).Session.Commands.AddCommandGroup(this);
            // The parent must be an IApplicationComm, otherwise the cast above throws before this
            // listener registration happens.
            RegisterCommandListener(this);

        }
        [LaunchableMethod("System")]
        public virtual void CloseSystem(ICommContext context)
        {
            CloseOut(context);
        }


        [LaunchableMethod("Event")]
        public virtual void AddEventHandler(IBasicCommandHandler handler)
        {
            lock (m_lock)
            {
                // Adding the same handler twice is ignored, so it is not called twice per
                // broadcast.
                if (!m_eventHandlers.Contains(handler))
                {
                    m_eventHandlers.Add(handler);
                }
            }

        }

        [LaunchableMethod("System")]
        public virtual void AddEventHandlerToCache(IBasicCommandHandler handler)
        {
            // Handlers with a GUID are keyed by it and other ICommBase handlers by their path from
            // the last GUID. Writing through the indexer replaces an existing entry with the same
            // key. A handler that is neither is not cached.
            if (handler is IGuidComm)
            {
                m_targetedMap[((IGuidComm)handler).GUID] = handler;
            }
            else
            {
                if (handler is ICommBase)
                {
                    m_targetedMap[new GuidPath((ICommBase)handler).GetPathFromLastGuid()] = handler;
                }
            }
        }
        [LaunchableMethod("System")]
        public virtual void RemoveEventHandlerFromCache(IBasicCommandHandler handler)
        {
            // An IGuidComm handler must also be an IContainerComm, or the cast below throws. The
            // true argument removes the GUIDs of all nested children as well; keys that are absent
            // are ignored.
            if (handler is IGuidComm)
            {
                m_targetedMap.Remove(((IGuidComm)handler).GUID);

                foreach (IGuidComm child in ((IContainerComm)handler).GetCommChildren<IGuidComm>(true))
                {
                    m_targetedMap.Remove(child.GUID);
                }
            }
            else
            {
                if (handler is ICommBase)
                {
                    m_targetedMap.Remove(new GuidPath((ICommBase)handler).GetPathFromLastGuid());
                }
            }
        }
        [LaunchableMethod("System")]
        public virtual void HandleTargetedEvent(List<string> handlers, ICommBase sender, Commands.CommandEventArgs args)
        {
            // Names that are not in m_targetedMap are skipped silently. A name that resolves to
            // something other than an ICommandHandler is also skipped.
            foreach (string handler in handlers)
            {
                if (m_targetedMap.ContainsKey(handler))
                {
                    ICommBase comm = PathComm.GetFromGUID(handler, args.Context);
                    if (comm is ICommandHandler)
                    {
                        ICommandHandler handlerComm=(ICommandHandler)comm;
                        handlerComm.EventHandlingDepth += 1;
                        handlerComm.HandleCommandEvent(sender, args);
                        handlerComm.EventHandlingDepth -= 1;
                    }
                }
            }
        }

        [LaunchableMethod("System")]
        public virtual void Play(ICommContext context)
        {
        }

        [LaunchableMethod("Event")]
        public virtual void RemoveEventHandler(IBasicCommandHandler handler)
        {
            lock (m_lock)
            {
                m_eventHandlers.Remove(handler);
            }
        }

        /// <summary>
        /// Raises the event.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="args">The <see cref="CommandEventArgs"/> instance containing the event data.</param>
        [LaunchableMethod("Event")]
        public virtual void RaiseEvent(ICommBase sender, CommandEventArgs args)
        {
            ((IApplicationComm)Parent).Session.Commands.SendCommandEvent(sender, args);
        }

        /// <summary>
        /// Called when [comm event occurs].
        /// </summary>
        /// <param name="sender">Object comm sender.</param>
        /// <param name="args">Event arguments.</param>
        [LaunchableMethod("Event")]
        public virtual void HandleCommandEvent(ICommBase sender, CommandEventArgs args)
        {
            lock (m_lock)
            {
                // Both Targeted and Isolated events reach only the names in args.Targets; every
                // other mode is broadcast.
                if (args.Mode == CommandMode.Targeted || args.Mode == CommandMode.Isolated)
                {
                    HandleTargetedEvent(args.Targets, sender, args);
                }
                else
                {
                    // The lock is reentrant, so a handler that adds or removes handlers on this
                    // thread changes the list mid-dispatch. Reading Count on each pass follows
                    // those changes, whereas a foreach enumerator would throw.
                    for (int x = 0; x < m_eventHandlers.Count; x += 1)
                    {
                        m_eventHandlers[x].EventHandlingDepth += 1;
                        m_eventHandlers[x].HandleCommandEvent(sender, args);
                        m_eventHandlers[x].EventHandlingDepth -= 1;
                    }
                }
            }

        }

        /// <summary>
        /// Example with group "a.b.c": if "a" exists and "b" is missing, null is returned unless
        /// createIfNotExist is set. If it is set, containers "b" and then "c" are created. If "b"
        /// exists but is not a container, the walk stops and "a" is returned.
        /// </summary>
        public virtual IContainerComm GetChildFromPath(string group, bool createIfNotExist, ICommContext context)
        {
            List<string> list = StringUtilities.SplitByString(group, ".");

            IContainerComm parent = this;
            int pos = 0;
            foreach (string node in list)
            {
                if (!parent.Contains(node))
                {
                    if (!createIfNotExist)
                    {
                        return null;
                    }
                    IContainerComm newchild = getNewChildContainer(list, pos, context);
                    parent.Add(newchild);
                }
                else
                {
                    if (!(parent[node] is IContainerComm))
                    {
                        // Stops at the last container reached instead of failing, so the result
                        // may be shallower than the path asked for.
                        break;
                    }
                }
                parent = (IContainerComm)parent[node];
                ++pos;
            }
            return parent;
        }

        /// <summary>
        /// Override hook for the kind of container GetChildFromPath creates; nodes[pos] is the
        /// segment being created.
        /// </summary>
        protected virtual IContainerComm getNewChildContainer(List<string> nodes, int pos, ICommContext context)
        {
            return new SimpleContainerComm(nodes[pos]);
        }






    }

}
