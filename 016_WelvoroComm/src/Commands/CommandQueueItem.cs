/*
 * Immutable pairing of an event sender with its CommandEventArgs; the default value holds nulls in
 * both.
 */
using Welvoro.Comm.Base;

namespace Welvoro.Comm.Commands
{
    public struct CommandQueueItem
    {
        private object m_sender;
        private CommandEventArgs m_args;

        public object Sender
        {
            get { return m_sender; }
        }

        public CommandEventArgs Args
        {
            get { return m_args; }
        }

        public CommandQueueItem(object sender, CommandEventArgs args)
        {
            m_sender = sender;
            m_args = args;
        }
    }
}
