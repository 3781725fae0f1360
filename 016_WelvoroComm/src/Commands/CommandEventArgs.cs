/*
 * Carries one command event: the command name, a list of target paths, a group, a dispatch mode, a
 * data dictionary, the context and a Handled flag. Targets can be given as a comma-separated
 * string or as an object, whose GUID path is used. ResolveTarget and ResolveTargets turn target
 * paths into objects and cache each lookup per path. ToArgPacked and the ArgPacket constructor
 * turn the arguments into a packet for queuing and back again; a packet carries only the first
 * target and the context as a string.
 */
using System;
using System.Collections.Generic;

using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Utils;

namespace Welvoro.Comm.Commands
{
    public class CommandEventArgs : EventArgs
    {
        protected string m_commandName;
        protected List<string> m_targets;
        /// <summary>
        /// Maps each target path to the object it resolved to. A null result is cached as well, so
        /// a path is looked up at most once.
        /// </summary>
        protected Dictionary<string, ICommBase> m_targetsCache;
        protected string m_group;
        protected CommandMode m_mode;
        protected Dictionary<string, object> m_data;
        protected ICommContext m_context;
        protected bool m_handled;

        public string CommandName
        {
            get
            {
                return m_commandName;
            }
        }

        /// <summary>
        /// The first target, or an empty string when there are no targets.
        /// </summary>
        public string Target
        {
            get
            {
                if (m_targets.Count > 0)
                {
                    return m_targets[0];
                }

                return string.Empty;
            }
        }

        public List<string> Targets
        {
            get 
            { 
                return m_targets;
            }
        }

        public string Group
        {
            get
            {
                return m_group;
            }
        }

        public CommandMode Mode
        {
            get
            {
                return m_mode;
            }
        }

        public bool Handled
        {
            get
            {
                return m_handled;
            }
            set
            {
                m_handled = value;
            }
        }

        public Dictionary<string, object> Data
        {
            get
            {
                return m_data;
            }
        }

        public ICommContext Context
        {
            get
            {
                return m_context;
            }
        }

        public CommandEventArgs(ArgPacket packet)
        {
            // The context is rebuilt from the packet's string form, and only the packet's single
            // target is restored.
            m_context = new CommContext(packet.Context);

            m_commandName = packet.CommandName;
            m_mode = packet.Mode;
            m_group = packet.Group;
            m_data = packet.Data.ToDictionary();

            m_targets = new List<string>();
            m_targetsCache = new Dictionary<string, ICommBase>();
            m_targets.Add(packet.Target);

        }

        public CommandEventArgs(string commandName)
        {
            m_commandName = commandName;

            // With only a name, the event is a Broadcast with no group, no targets, empty data and
            // no context.
            m_mode = CommandMode.Broadcast;
            m_group = "";
            m_targets = new List<string>();

            m_data = new Dictionary<string, object>();
            m_targetsCache = new Dictionary<string, ICommBase>();
        }

        public CommandEventArgs(string commandName, string targets, ICommContext context, Dictionary<string, object> data)
            : this(commandName)
        {
            m_mode = CommandMode.Targeted;
            // For example, "a,b" gives two targets, and Target returns "a".
            m_targets = StringUtilities.SplitByComma(targets);
            m_data = data;
            m_context = context;
        }

        public CommandEventArgs(string commandName, ICommBase target, ICommContext context, Dictionary<string, object> data)
            : this(commandName)
        {
            m_mode = CommandMode.Targeted;
            m_targets = new List<string>();
            // The target is stored as its path from the last GUID.
            m_targets.Add(new GuidPath(target).GetPathFromLastGuid());
            m_data = data;
            m_context = context;
        }

        public CommandEventArgs(string commandName, string targets, ICommContext context, Dictionary<string, object> data, string group, CommandMode mode)
            : this(commandName, targets, context, data)
        {
            m_group = group;
            m_mode = mode;
        }

        public CommandEventArgs(string commandName, ICommBase target, ICommContext context, Dictionary<string, object> data, string group, CommandMode mode)
            : this(commandName, target, context, data)
        {
            m_group = group;
            m_mode = mode;
        }


        /// <summary>
        /// Resolves the first target, caching the result.
        /// </summary>
        /// <returns>The resolved object, or null when there is no target.</returns>
        public ICommBase ResolveTarget()
        {
            if (!string.IsNullOrEmpty(Target))
            {
                // Cache the path resolution.
                if (!m_targetsCache.ContainsKey(Target))
                {
                    // The lookup goes through PathComm.FindObject with this event's context, so
                    // the context must be set.
                    m_targetsCache[Target] = Atoms.PathComm.FindObject(Target, Context);
                }

                // Return Cached value.
                return m_targetsCache[Target];
            }

            return null;
        }

        public List<ICommBase> ResolveTargets()
        {
            List<ICommBase> targetResolutions = new List<ICommBase>();

            foreach (string path in Targets)
            {
                // Empty paths are skipped, so the result can hold fewer entries than Targets. A
                // path that resolved to null is still included as null.
                if (!string.IsNullOrEmpty(path))
                {
                    // Cache the path resolution.
                    if (!m_targetsCache.ContainsKey(path))
                    {
                        m_targetsCache[path] = Atoms.PathComm.FindObject(path, Context);
                    }

                    // Add Cached value.
                    targetResolutions.Add(m_targetsCache[path]);
                }
            }

            return targetResolutions;
        }

        public CommandEventArgs CopyFrom(string commandKey, string target, Dictionary<string, object> data, ICommContext context)
        {
            // Empty arguments fall back to this event's name and first target. Group and mode are
            // always copied unchanged.
            if (string.IsNullOrEmpty(commandKey))
            {
                commandKey = CommandName;
            }

            if (string.IsNullOrEmpty(target))
            {
                target = Target;
            }

            Dictionary<string, object> tempData = new Dictionary<string, object>();
            if (data != null && data.Count > 0)
            {
                // Supplied data is used as given, not copied, and this event's entries are added
                // into it. A key present in both makes Dictionary.Add throw.
                tempData = data;
            }

            if (Data != null && Data.Count > 0)
            {
                foreach (string key in Data.Keys)
                {
                    tempData.Add(key, Data[key]);
                }
            }

            return new CommandEventArgs(commandKey, target, context, tempData, Group, Mode);
        }

        /// <summary>
        /// Only the first target goes into the packet, so the other targets are lost in a round
        /// trip through a queue.
        /// </summary>
        public ArgPacket ToArgPacked()
        {
            ArgPacket packet = new ArgPacket();
            packet.CommandName = CommandName;
            packet.Target = Target;
            packet.Mode = Mode;
            packet.Group = Group;
            packet.Data = new DictionaryProxy<string, object>(Data);
            packet.Context = Context.ToString();

            return packet;
        }

        public override string ToString()
        {
            string evalString = string.Empty;

            foreach (string key in this.Data.Keys)
            {
                // Data {a=1, b=null} gives "a=1;b=;".
                evalString +=
                    key + "=" + (this.Data[key] == null ? string.Empty : this.Data[key].ToString()) + ";";
            }

            return evalString;
        }

        public virtual string ToStringExpandGUIDs()
        {
            string evalString = string.Empty;

            foreach (string key in this.Data.Keys)
            {
                string value = this.Data[key] == null ? string.Empty : this.Data[key].ToString();
                if (GuidPath.IsValidGuid(value))
                {
                    IGuidComm comm = GuidComm.GetGuid<IGuidComm>(value, m_context);
                    if (comm != null)
                    {
                        // A value that is a valid GUID and resolves to an object becomes
                        // "value<path@value>". A GUID that does not resolve is left as it is.
                        value = value + "<" + comm.Path + "@" + value + ">";
                    }
                }
                evalString += key + "=" + value + ";";
            }

            return evalString;
        }
    }
}
