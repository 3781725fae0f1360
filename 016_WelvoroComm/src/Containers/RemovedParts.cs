using System;
using System.Collections.Generic;

namespace Welvoro.Comm.Containers
{
    /// <summary>
    /// Reads lines of the form "lastWrite TAB path" and tells whether a file was recorded as removed.
    /// </summary>
    internal sealed class RemovedParts
    {
        /// <summary>
        /// Keys ignore case, so the same path written in different case counts as one file.
        /// </summary>
        private readonly Dictionary<string, long> m_files =
            new Dictionary<string, long>(StringComparer.OrdinalIgnoreCase);

        public RemovedParts(IEnumerable<string> lines)
        {
            foreach (var line in lines)
            {
                var tab = line.IndexOf('\t');
                // Lines with no tab, a tab first, or a number that does not parse are skipped; a
                // later line for the same path replaces an earlier one.
                if (tab > 0 && long.TryParse(line.Substring(0, tab), out var lastWrite))
                    m_files[Key(line.Substring(tab + 1))] = lastWrite;
            }
        }

        /// <summary>
        /// Writes the normalised key so that lines read back match what Removed looks up.
        /// </summary>
        public static string Line(string path, long lastWrite) => lastWrite + "\t" + Key(path);

        /// <summary>
        /// True if the path was recorded with the same last-write value.
        /// </summary>
        public bool Removed(string path, long lastWrite) =>
            m_files.TryGetValue(Key(path), out var recorded) && recorded == lastWrite;

        /// <summary>
        /// Example: " \dir\a.txt " becomes "dir/a.txt"; backslashes and slashes count the same and
        /// leading slashes are removed.
        /// </summary>
        private static string Key(string path) => path.Trim().Replace('\\', '/').TrimStart('/');
    }
}
