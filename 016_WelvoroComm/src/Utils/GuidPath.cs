using System;
using System.Collections.Generic;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;

namespace Welvoro.Comm.Utils
{
    /// <summary>
    /// The path of an object from the nearest GUID object above it (itself included), in the form
    /// "GUID/Child/Atom" that SearchManager.UnscriptedPathSearch resolves.
    /// </summary>
    public class GuidPath
    {
        private string m_lastGuid;
        private List<string> m_names;

        public GuidPath(object comm)
        {
            m_lastGuid = string.Empty;
            m_names = new List<string>();
            ICommBase cur = comm as ICommBase;
            while (cur != null)
            {
                if (cur is IGuidComm)
                {
                    m_lastGuid = ((IGuidComm)cur).GUID;
                    break;
                }
                m_names.Insert(0, cur.Name);
                cur = cur.Parent;
            }
        }

        /// <summary>
        /// The GUID of the nearest GUID object, or the empty string when there is none.
        /// </summary>
        public string GetLastGuid()
        {
            return m_lastGuid;
        }

        /// <summary>
        /// The names below the nearest GUID object, slash separated.
        /// </summary>
        public string GetPathAfterLastGuid()
        {
            return string.Join("/", m_names.ToArray());
        }

        /// <summary>
        /// The GUID followed by the names below it.
        /// </summary>
        public string GetPathFromLastGuid()
        {
            if (m_names.Count == 0)
                return m_lastGuid;
            if (string.IsNullOrEmpty(m_lastGuid))
                return GetPathAfterLastGuid();
            return m_lastGuid + "/" + GetPathAfterLastGuid();
        }

        public override string ToString()
        {
            return GetPathFromLastGuid();
        }

        public static bool IsValidGuid(string value)
        {
            Guid guid;
            return !string.IsNullOrEmpty(value) && Guid.TryParse(value, out guid);
        }
    }
}
