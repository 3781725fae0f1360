using System;

using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;

using Welvoro.CoolSim.Interfaces;
using I = Welvoro.CoolSim.Interfaces;

namespace Welvoro.CoolSim.Extensions
{
    /// <summary>
    /// Record of information about a job that exists on a remote PlatformDesktop--
    /// holds several IRemoteContainers use the container for actions like connecting, 
    /// schema, job start, stop, kill, report, upload project etc.--
    /// should be in a top level document of an application of an editor, so it can be launched-
    /// not launched from within a project or a case
    /// </summary>
    public class RemoteSession : DocumentComm , IRemoteSession
    {
        /// <summary>
        /// Dates are kept as strings and start empty rather than null, so a session that has not
        /// started or stopped still persists cleanly.
        /// </summary>
        string m_startDate = string.Empty;
        [StateProperty(FieldTypes.Text)]
        public virtual string StartDate
        {
            get { return m_startDate; }
            set { m_startDate = value; }
        }

        string m_stoppedDate = string.Empty;
        [StateProperty(FieldTypes.Text)]
        public virtual string StoppedDate
        {
            get { return m_stoppedDate; }
            set { m_stoppedDate = value; }
        }

        double m_cpuHours = 0;
        [StateProperty(FieldTypes.Double)]
        public virtual double CPUHours
        {
            get { return m_cpuHours; }
            set { m_cpuHours = value; }
        }

        /// <summary>
        /// A job id of -1 marks a session not yet known to the remote facility.
        /// </summary>
        int m_jobId = -1;
        [StateProperty(FieldTypes.Integer)]
        public virtual int JobId
        {
            get { return m_jobId; }
            set { m_jobId = value; }
        }

        /// <summary>
        /// Status starts as Unknown until the facility reports otherwise; the setter stores the
        /// value without raising any change notice.
        /// </summary>
        RemoteStatus m_sessionStatus = RemoteStatus.NotStarted;
        [StateProperty(FieldTypes.String50)]
        public virtual RemoteStatus SessionStatus
        {
            get { return m_sessionStatus; }
            set 
            { 
                m_sessionStatus = value;
            }
        }
    }
}
