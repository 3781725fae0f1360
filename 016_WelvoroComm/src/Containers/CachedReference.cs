/*
 * Weak references to GUID-bearing comms. WeakGuidComm is built through Create and copies the
 * target's GUID at construction, so the id is read from the wrapper itself. WeakCache only sets up
 * a string-keyed map of these wrappers.
 */
using System.Collections.Generic;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Utils;

namespace Welvoro.Comm.Containers
{
    public class WeakCache
    {
        Dictionary<string, WeakGuidComm> m_cache;
        public WeakCache()
        {
            m_cache = new Dictionary<string, WeakGuidComm>();
        }
    }

    public class WeakGuidComm : WeakCommReference<IGuidComm>
    {
        /// <summary>
        /// Copied once from the target in the constructor and never updated.
        /// </summary>
        string m_guid;

        public string GUID
        {
            get
            {
                return m_guid;
            }
        }

        public static WeakGuidComm Create(IGuidComm target)
        {
            return new WeakGuidComm(target);
        }


        protected WeakGuidComm(IGuidComm target)
            :base(target)
        {
            m_guid = target.GUID;
        }
    }
}
