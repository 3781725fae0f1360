/*
 * Holds one application message as persisted state properties: its key, text, priority, timestamp,
 * originator, debug and context details, and its read, archive and notify flags. The two
 * CreateNewMessage factories fill the key, text, originator and priority and stamp EventDate from
 * the local clock. The second factory also records the creating context as text. GetPlainText
 * renders a two-line summary of the message.
 */
using System;
using System.Text;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Guids;

namespace Welvoro.Comm.Extensions
{
    // ////////////////////////////////////////////////////
    //! @brief   Provides expanded interface plus comm handling that is mandated by IMessageComm
    //!
    // ////////////////////////////////////////////////////

    public class MessageComm : GuidComm, IMessageComm
    {
        private string m_date;
        private string m_message;
        private string m_originatorInfo;
        private string m_debugInfo;
        private string m_originalContext;
        private bool m_isRead;
        private bool m_doNotArchive;
        private bool m_notifyImmediately;
        private int m_priority;
        private MessageKey m_messageKey;

        [StateProperty(FieldTypes.Date)]
        public virtual string EventDate
        {
            get => m_date;
            set => m_date = value;
        }

        [StateProperty(FieldTypes.Text)]
        public virtual string OriginatorInfo
        {
            get => m_originatorInfo;
            set => m_originatorInfo = value;
        }

        [StateProperty(FieldTypes.Text)]
        public virtual string DebugInfo
        {
            get => m_debugInfo;
            set => m_debugInfo = value;
        }

        [StateProperty(FieldTypes.Text)]
        public virtual string Message
        {
            get => m_message;
            set => m_message = value;
        }

        [StateProperty(FieldTypes.Text)]
        public virtual string OriginalContext
        {
            get => m_originalContext;
            set => m_originalContext = value;
        }

        [StateProperty(FieldTypes.String50)]
        public virtual MessageKey Key
        {
            get => m_messageKey;
            set => m_messageKey = value;
        }

        [StateProperty(FieldTypes.Boolean)]
        public virtual bool IsRead
        {
            get => m_isRead;
            set => m_isRead = value;
        }

        [StateProperty(FieldTypes.Boolean)]
        public virtual bool DoNotArchive
        {
            get => m_doNotArchive;
            set => m_doNotArchive = value;
        }

        [StateProperty(FieldTypes.Boolean)]
        public virtual bool NotifyImmediately
        {
            get => m_notifyImmediately;
            set => m_notifyImmediately = value;
        }

        [StateProperty(FieldTypes.Integer)]
        public virtual int Priority
        {
            get => m_priority;
            set => m_priority = value;
        }

        public static IMessageComm CreateNewMessage(
            MessageKey key,
            string message,
            string originatorInfo,
            int priority)
        {
            // Only these four values come from the caller. IsRead, DoNotArchive and
            // NotifyImmediately stay false, and DebugInfo and OriginalContext stay null.
            IMessageComm messageComm = new MessageComm {
                Key = key,
                Message = message,
                OriginatorInfo = originatorInfo,
                Priority = priority
            };

            // Date and time are each formatted in the current culture and joined with a space. The
            // clock is read once for each part, and the result is stored as text rather than as a
            // DateTime.
            messageComm.EventDate = DateTime.Now.ToShortDateString()
                + " " + DateTime.Now.ToLongTimeString();

            return messageComm;
        }

        public static IMessageComm CreateNewMessage(
            MessageKey key,
            string message,
            string originatorInfo,
            int priority,
            ICommContext context)
        {
            IMessageComm messageComm = new MessageComm {
                Key = key,
                Message = message,
                OriginatorInfo = originatorInfo,
                Priority = priority
            };

            messageComm.EventDate = DateTime.Now.ToShortDateString()
                + " " + DateTime.Now.ToLongTimeString();

            // A null context throws here, after the message has already been built and stamped.
            messageComm.OriginalContext = context.ToString();

            return messageComm;
        }

        public string GetPlainText()
        {
            StringBuilder sb = new StringBuilder();
            // The first line is key, timestamp and priority separated by commas, and the second
            // line is the message text. For an Error key with priority 8, the first line ends in
            // ", 8". Each line ends with the platform newline.
            sb.AppendLine(Key.ToString() + ", "
                + EventDate + ", " + Priority.ToString());

            sb.AppendLine(Message);

            return sb.ToString();
        }
    }
}
