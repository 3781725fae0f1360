using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;

namespace Welvoro.Comm.Containers
{
    /// <summary>
    /// Catalog filing logic.  A 'Members Of <catalog>' section whose catalog
    /// case-insensitively equals one of the candidate catalogs files each listed
    /// guid into it.  An unlisted guid is filed into the catalog most often
    /// chosen for its type (ordinal key order on ties), or its own type.
    /// </summary>
    internal sealed class CatalogFiling
    {
        #region Member data

        // The section naming a catalog is 'Members Of ' + catalog; every
        // listed guid is then bound to that catalog.
        public const string MembersOf = "Members Of ";

        private readonly Dictionary<string, string> m_members = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
        private readonly HashSet<string> m_listed = new HashSet<string>(StringComparer.OrdinalIgnoreCase);
        private readonly Dictionary<string, Dictionary<string, int>> m_byType = new Dictionary<string, Dictionary<string, int>>(StringComparer.OrdinalIgnoreCase);

        /// <summary>
        /// The catalogs that guids were filed into
        /// </summary>
        public HashSet<string> Filed { get; } = new HashSet<string>(StringComparer.OrdinalIgnoreCase);

        #endregion

        #region Constructor

        /// <summary>
        /// Create the filing logic from the catalog sections
        /// </summary>
        /// <param name="sections">The sections, keyed by section name</param>
        /// <param name="catalogs">The candidate catalogs</param>
        public CatalogFiling(IEnumerable<KeyValuePair<string, IEnumerable<string>>> sections,
            IEnumerable<string> catalogs)
        {
            // Snapshot the candidate catalogs
            var all = catalogs.ToList();
            foreach (var section in sections)
            {
                var key = section.Key;
                if (!key.StartsWith(MembersOf, StringComparison.OrdinalIgnoreCase))
                    continue;
                // The catalog name follows the prefix with the surrounding spaces trimmed, so
                // "Members Of  Pumps " gives "Pumps".
                var catalog = key.Substring(MembersOf.Length).Trim();
                // Recorded as listed even when no candidate catalog matches, which keeps it from
                // counting as left over.
                m_listed.Add(catalog);
                var target = all.FirstOrDefault(n => string.Equals(n, catalog, StringComparison.OrdinalIgnoreCase));
                if (target == null)
                    continue;
                foreach (var member in section.Value)
                    if (member.Trim().Length > 0 && !m_members.ContainsKey(member.Trim()))
                        m_members[member.Trim()] = target;
            }
        }

        #endregion

        #region Public Methods

        /// <summary>
        /// The catalog a listed guid is filed into, counted for the given type,
        /// or null when none is listed
        /// </summary>
        public string Listed(string guid, string type)
        {
            // A null guid is looked up as an empty string, and blank members are never stored, so
            // it always returns null.
            if (!m_members.TryGetValue(guid ?? string.Empty, out var catalog))
                return null;
            if (!m_byType.TryGetValue(type, out var counts))
                counts = m_byType[type] = new Dictionary<string, int>(StringComparer.OrdinalIgnoreCase);
            counts.TryGetValue(catalog, out var seen);
            // Counts how often each catalog is chosen for a type; Unlisted uses these counts.
            counts[catalog] = seen + 1;
            Filed.Add(catalog);
            return catalog;
        }

        /// <summary>
        /// The catalog an unlisted guid of the given type is filed into
        /// </summary>
        public string Unlisted(string type)
        {
            var catalog = type;
            if (m_byType.TryGetValue(type, out var counts))
                catalog = counts.OrderByDescending(c => c.Value).ThenBy(c => c.Key, StringComparer.Ordinal).First().Key;
            Filed.Add(catalog);
            return catalog;
        }

        /// <summary>
        /// A catalog left over: no table of its own, neither listed nor filed
        /// into, and one of the part types
        /// </summary>
        public bool IsLeftOver(string catalog, bool hasCreatedTable, ICollection<string> partTypes)
        {
            // Requires all four conditions. The part type match ignores case.
            return !hasCreatedTable && !m_listed.Contains(catalog) && !Filed.Contains(catalog) &&
                partTypes.Contains(catalog, StringComparer.OrdinalIgnoreCase);
        }

        #endregion
    }
    //;// Ending class CatalogFiling
}
