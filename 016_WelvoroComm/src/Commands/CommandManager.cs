using Welvoro.Comm.Base;
using System;
using System.Collections.Generic;
using System.Resources;
using System.Windows.Forms;

namespace Welvoro.Comm.Commands
{
    /// <summary>
    /// Command manager passing command events to the command groups and recorders
    /// </summary>
    public class CommandManager
    {
        private List<ICommandGroup> m_commandGroups;
        private List<IRecorderComm> m_recorderComms;
        /// <summary>
        /// The lock is static, so all managers share it for recorder changes.
        /// </summary>
        private static object syncRoot = new Object();

        #region Contructor

        /// <summary>
        /// Default constructor
        /// </summary>
        public CommandManager()
        {
            m_recorderComms = new List<IRecorderComm>();
            m_commandGroups = new List<ICommandGroup>();
        }

        #endregion

        #region Public Methods

        /// <summary>
        /// Add a new command group to the manager
        /// </summary>
        public void AddCommandGroup(ICommandGroup group)
        {
            // A group is added only once, compared with Contains.
            if (!m_commandGroups.Contains(group))
                m_commandGroups.Add(group);
        }

        /// <summary>
        /// Gets the command groups
        /// </summary>
        public List<ICommandGroup> GetCommandGroups()
        {
            return m_commandGroups;
        }

        /// <summary>
        /// Receive a command event from one of the commands and pass it to all recorder object interested
        /// </summary>
        public void RecordCommandEvent(ICommBase sender, CommandEventArgs args, bool isLocalized)
        {
            // Copy the recorder commands list within a lock before looping,
            // so external attach/detach on another thread cannot mutate
            // the enumeration (which would crash with InvalidOperationException).
            List<IRecorderComm> recorderSnapshot = new List<IRecorderComm>();
            lock (syncRoot)
            {
                recorderSnapshot.AddRange(m_recorderComms);
            }
            foreach (IRecorderComm recorderComm in recorderSnapshot)
                recorderComm.RecordCommandEvent(sender, args, isLocalized);
        }

        /// <summary>
        /// Receive a command event from one of the commands and pass it to all interested groups
        /// </summary>
        public void SendCommandEvent(ICommBase sender, CommandEventArgs args)
        {
            // Recorders receive the event before any group does.
            RecordCommandEvent(sender, args, false);

            // The group list is read without the lock, so groups should be added on the same
            // thread that sends events.
            foreach (ICommandGroup commGrp in m_commandGroups)
                commGrp.ReceiveCommandDirect(args.Group, sender, args);
        }

        /// <summary>
        /// Attach a recorder to receive the command events
        /// </summary>
        /// <param name="recorder">The recorder to attach</param>
        public void AttachCommandRecorder(IRecorderComm recorder)
        {
            lock (syncRoot)
            {
                // The same recorder can be attached twice; it then receives each event twice, and
                // one detach removes only one entry.
                m_recorderComms.Add(recorder);
            }
        }

        /// <summary>
        /// Detach a recorder from the command events
        /// </summary>
        /// <param name="recorder">The recorder to detach</param>
        public void DetachCommandRecorder(IRecorderComm recorder)
        {
            lock (syncRoot)
            {
                m_recorderComms.Remove(recorder);
            }
        }

        #endregion
    }
    //;// Ending class CommandManager
}
