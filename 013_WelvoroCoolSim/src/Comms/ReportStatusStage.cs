/*
 * Holds a report's progress as seven independent yes/no flags, each read and written through a
 * matching property, along with the report name, the comm context and its root document captured
 * at construction. Nothing in the class orders the flags or ties one to another, so callers decide
 * when each one is set.
 */
using Welvoro.Comm;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;

namespace Welvoro.CoolSim.Comms
{
    public class ReportStatusStage
    {
        /// <summary>
        /// All seven flags start false under either constructor: the parameterless one sets them
        /// explicitly, and the two-argument one relies on the C# default for bool.
        /// </summary>
        protected bool m_isJobUploaded;
        protected bool m_isInputFileGenerated;
        protected bool m_isMeshGenerated;
        protected bool m_isCFDSimulated;
        protected bool m_isGraphicsGenerated;
        protected bool m_isReportGenerated;
        protected bool m_isReportDownloaded;

        /// <summary>
        /// Assigned only by the two-argument constructor; after the parameterless constructor these
        /// three fields stay null.
        /// </summary>
        protected ICommContext m_context;
        protected DocumentComm m_doc;
        protected string m_reportName;

        public bool IsJobUpload
        {
            get { return m_isJobUploaded; }
            set { m_isJobUploaded = value; }
        }

        public bool IsInputFileGenerated
        {
            get { return m_isInputFileGenerated; }
            set { m_isInputFileGenerated = value; }
        }

        public bool IsMeshGenerated
        {
            get { return m_isMeshGenerated; }
            set { m_isMeshGenerated = value; }
        }

        public bool IsCFDSimulated
        {
            get { return m_isCFDSimulated; }
            set { m_isCFDSimulated = value; }
        }

        public bool IsGraphicsGenerated
        {
            get { return m_isGraphicsGenerated; }
            set { m_isGraphicsGenerated = value; }
        }

        public bool IsReportGenerated
        {
            get { return m_isReportGenerated; }
            set { m_isReportGenerated = value; }
        }

        public bool IsReportDownloaded
        {
            get { return m_isReportDownloaded; }
            set { m_isReportDownloaded = value; }
        }

        public ReportStatusStage()
        {
            m_isJobUploaded = false;
            m_isInputFileGenerated = false;
            m_isMeshGenerated = false;
            m_isCFDSimulated = false;
            m_isGraphicsGenerated = false;
            m_isReportGenerated = false;
            m_isReportDownloaded = false;

        }

        public ReportStatusStage(string name, ICommContext context)
        {
            m_reportName = name;
            m_context = context;
            // A direct cast, so a root document of another type throws InvalidCastException, and a
            // null context throws before the cast is reached.
            m_doc = (DocumentComm)context.CurrentRootDocument;
        }

    }
}
