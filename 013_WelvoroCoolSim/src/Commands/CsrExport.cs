using System;
using System.Collections.Generic;
using System.IO;
using System.IO.Compression;
using Welvoro.Comm.Utils;

namespace Welvoro.CoolSim.Commands
{
    /// <summary>
    /// Builds a report bundle: the report pages, under a top-level report
    /// folder, packed into a '.csr' archive.
    /// </summary>
    public static class CsrExport
    {
        /// <summary>
        /// One entry to bundle: an archive path ('/' or '\'), and the file
        /// its bytes come from, or null for a folder.
        /// </summary>
        public sealed class Entry
        {
            public string Path;
            public string Source;
        }

        /// <summary>
        /// What a write carried: the number of files copied, whether the
        /// archive was written, and the paths that could not be copied.
        /// Nothing is written when no file was copied.
        /// </summary>
        public sealed class Result
        {
            public int Copied;
            public bool Written;
            public readonly List<string> NotCopied = new List<string>();
        }

        /// <summary>Whether an entry belongs to the report's pages: anything
        /// under HTML or result*, or the root page.</summary>
        public static bool IsReportPage(string path, bool isFolder)
        {
            // Separators of either style are accepted and empty segments dropped, so "HTML//a" and
            // "/HTML/a" both yield "HTML", "a".
            var seg = path.Split(new[] { '\\', '/' }, StringSplitOptions.RemoveEmptyEntries);
            if (seg.Length == 0) return false;
            // Only a file at top level named exactly "data_center_report.html" passes; a top-level
            // folder falls through to the prefix test.
            if (seg.Length == 1 && !isFolder) return seg[0] == "data_center_report.html";
            // Ordinal comparison, so "Results" does not match while "result_1" does.
            return seg[0] == "HTML" || seg[0].StartsWith("result", StringComparison.Ordinal);
        }

        /// <summary>
        /// Writes the entries to 'target' as a report bundle under a
        /// top-level 'report' folder. The files are copied into a temporary
        /// tree that is deleted afterwards; the archive is built there and
        /// then copied to the target.
        /// </summary>
        public static Result Write(IEnumerable<Entry> entries, bool reportPagesOnly, string target,
                                   string tempRoot = null)
        {
            var result = new Result();
            var temp = tempRoot != null ? tempRoot : Path.GetTempPath();
            // A unique folder for each call stops concurrent writes from colliding.
            var work = Path.Combine(temp, "CoolSim-csr-" + Guid.NewGuid().ToString("N"));
            var contents = Path.Combine(work, "report");
            // The trailing separator matters: "report2/x" must not pass as lying under "report".
            var prefix = Path.GetFullPath(contents + Path.DirectorySeparatorChar);
            try
            {
                Directory.CreateDirectory(contents);
                foreach (var entry in entries)
                {
                    var isFolder = entry.Source == null;
                    if (reportPagesOnly && !IsReportPage(entry.Path, isFolder))
                        continue;
                    // Never write outside the contents root: a path that
                    // escapes it through ".." segments is recorded as not copied.
                    var datapath = entry.Path.Replace('/', '\\').Replace('\\', Path.DirectorySeparatorChar);
                    var dest = Path.GetFullPath(Path.Combine(contents, datapath));
                    // This also rejects a rooted entry path, because Combine discards contents
                    // when its second argument is rooted.
                    if (!dest.StartsWith(prefix, StringComparison.Ordinal))
                    {
                        result.NotCopied.Add(entry.Path);
                        continue;
                    }
                    // Folders are created even if empty, and they do not add to Copied.
                    if (isFolder) { Directory.CreateDirectory(dest); continue; }
                    try
                    {
                        Directory.CreateDirectory(Path.GetDirectoryName(dest));
                        // Any existing file is overwritten, so a duplicate path leaves the last
                        // entry's bytes.
                        File.Copy(entry.Source, dest, true);
                        result.Copied++;
                    }
                    catch (Exception ex) when (ex is IOException || ex is UnauthorizedAccessException)
                    {
                        result.NotCopied.Add(entry.Path);
                    }
                }
                // Nothing copied: no archive.
                if (result.Copied == 0) return result;
                // Building the archive outside contents keeps the archive from containing itself.
                var csr = Path.Combine(work, "report.csr");
                using (var archive = PackageZip.CreateNew(csr))
                    PackageZip.AddDirectory(archive, contents);
                // The target is overwritten only when the archive has been built in full.
                File.Copy(csr, target, true);
                result.Written = true;
                return result;
            }
            finally
            {
                try
                {
                    // Failure to delete is ignored, so it cannot mask the result or an exception
                    // already thrown.
                    if (Directory.Exists(work)) Directory.Delete(work, true);
                }
                catch (Exception ex) when (ex is IOException || ex is UnauthorizedAccessException) { }
            }
        }
    }
}
