/*
 * Holds the ICommBase object that a proxy forwards to, exposed as the IProxy Target property. The
 * protected field lets subclasses read or replace it directly.
 */
using System.Windows.Forms;
using Welvoro.Comm.Base;

namespace Welvoro.Comm.Proxy
{
    internal class CommBaseProxy : IProxy
    {
        #region member variables

        protected ICommBase m_target;

        #endregion member variables

        #region properties

        public ICommBase Target
        {
            get
            {
                return m_target;
            }
            set
            {
                m_target = value;
            }
        }

        #endregion properties
    }
}
