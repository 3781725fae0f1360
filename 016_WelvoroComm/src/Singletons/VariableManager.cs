/*
 * Provides one process-wide VariableManager, created on first access to Instance under
 * double-checked locking. The volatile field makes the finished object visible to threads that
 * skip the lock.
 */
using Welvoro.Comm.Base;

namespace Welvoro.Comm.Singletons
{
    public sealed class VariableManager
    {
        #region member variables
        private static volatile VariableManager m_instance;
        private static object syncRoot = new object();
        #endregion

        #region properties

        public static VariableManager Instance
        {
            get
            {
                if (m_instance == null)
                {
                    lock (syncRoot)
                    {
                        if (m_instance == null)
                            m_instance = new VariableManager();
                    }
                }
                return m_instance;
            }
        }

        #endregion

        #region constructors
        /// <summary>
        /// Private, so Instance is the only way to get an object.
        /// </summary>
        private VariableManager()
        {
        }
        #endregion
    }
}
