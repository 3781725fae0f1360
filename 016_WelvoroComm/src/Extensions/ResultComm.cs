using System;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Guids;
using Welvoro.Comm.Base;

namespace Welvoro.Comm.Extensions
{
    /**
     * \addtogroup Instructions 
     *  @{
     */

    /**
     * \addtogroup Requests 
     *  @{
     */

    /**
	* \brief A ResultComm holds the results of a request package. 
	* 
	* 
	* It carries the result action, the session id and an optional URL,
	* and contains the comm objects returned by the request. 
	*/
    public class ResultComm : ContainerComm, IResultComm
    {

        /// <summary>
        /// Uses the code-access-security Url type from System.Security.Policy rather than
        /// System.Uri.
        /// </summary>
        private System.Security.Policy.Url m_url;
        public System.Security.Policy.Url URL
        {
            get { return m_url; }
            set { m_url = value; }
        }

        private ResultAction m_action;
        public ResultAction Action
        {
            get { return m_action; }
            set { m_action = value; }
        }

        /// <summary>
        /// Default is Guid.Empty until a session id is assigned.
        /// </summary>
        private Guid m_sessionId;
        public Guid SessionId
        {
            get { return m_sessionId; }
            set { m_sessionId = value; }
        }
    }

    /** @} */
    /** @} */
}
