using System;
using System.IO;
using System.Text;
using System.IO.Compression;

namespace Welvoro.Comm.Utils {
	/// <summary>
	/// Thin wrapper over System.IO.Compression.ZipArchive used for packaging.
	///
	/// Safety contract:
	///   - Any back-slash in an entry name that is written is normalized to forward slash
	///     before hitting the .NET entry API.
	///   - Extraction paths are verified to resolve strictly inside the requested
	///     destination directory.
	///   - Progress callbacks are optional. When supplied, they fire per copied chunk
	///     with bytes-done / bytes-total of the current entry.
	///     The callback is invoked on the calling thread; a caller that updates GUI controls
	///     from a background thread must marshal to the UI thread itself.
	/// </summary>
	public static class PackageZip {
		/// <summary>
		/// Callback invoked while data is being copied. Fires once per stream chunk with
		/// the cumulative bytes handled for the CURRENT entry and (if known) the total
		/// size of that entry, plus the overall entry counter so a caller can compute an
		/// overall percentage across the whole zip.
		/// </summary>
		public delegate void ZipProgress(long entryBytesDone, long entryBytesTotal, int entriesDoneBefore, int totalEntries);

		/// <summary>
		/// Encoding used to read zip entry names that lack the UTF-8 flag: IBM Code Page 437,
		/// which maps every single byte 0x00 - 0xFF to a character.
		/// </summary>
		public static readonly Encoding EntryNameEncoding = Encoding.GetEncoding(437);

		/// <summary>Open an existing zip file for reading.</summary>
		public static ZipArchive OpenRead(string path) {
			// leaveOpen is false, so disposing the archive also closes the file.
			return new ZipArchive(System.IO.File.OpenRead(path), ZipArchiveMode.Read, false, EntryNameEncoding);
		}

		/// <summary>Open an existing zip stream for reading.</summary>
		public static ZipArchive OpenRead(Stream stream) {
			// The archive takes ownership of the stream and closes it when disposed.
			return new ZipArchive(stream, ZipArchiveMode.Read, false, EntryNameEncoding);
		}

		/// <summary>
		/// Open a new zip file for writing. Caller must Dispose the returned archive so
		/// the central directory is written to disk.
		/// </summary>
		public static ZipArchive CreateNew(string path) {
			// FileMode.Create truncates any existing file at this path.
			return new ZipArchive(
				System.IO.File.Open(path, FileMode.Create, FileAccess.Write),
				ZipArchiveMode.Create,
				false,
				// No encoding: ASCII names are written as before, others as UTF-8 with its flag.
				null
			);
		}

		/// <summary>
		/// Convert any back-slash entry names to forward-slash zip entry names.
		/// </summary>
		public static string NormalizeEntryName(string name) {
			return name.Replace('\\', '/');
		}

		/// <summary>
		/// Extract every entry into destDir, creating subdirectories as needed. Entries whose
		/// names resolve outside destDir are refused. Progress is reported per copied chunk
		/// if a callback is provided.
		/// </summary>
		public static void ExtractAll(ZipArchive archive, string destDir, ZipProgress progress = null) {
			System.IO.Directory.CreateDirectory(destDir);
			// The trailing separator keeps the prefix check from accepting a sibling folder: root
			// "out" must not match "out2\x".
			string destRoot = System.IO.Path.GetFullPath(destDir + System.IO.Path.DirectorySeparatorChar);

			int total = archive.Entries.Count;
			int done = 0;
			foreach (ZipArchiveEntry entry in archive.Entries) {
				// The path is checked before anything is written for this entry. Entries extracted
				// earlier stay on disk when a later one throws.
				string destPath = ResolveEntryPath(destDir, destRoot, entry.FullName);
				// Zip directory entries are marked by a trailing '/'.
				if (entry.FullName.EndsWith("/", StringComparison.Ordinal)) {
					System.IO.Directory.CreateDirectory(destPath);
				} else {
					string parent = System.IO.Path.GetDirectoryName(destPath);
					if (!string.IsNullOrEmpty(parent)) System.IO.Directory.CreateDirectory(parent);
					// The count is copied so the callback reports the number of entries finished
					// before this one.
					int doneBefore = done;
					CopyEntryToFile(entry, destPath, (entryDone, entryTotal) => {
						progress?.Invoke(entryDone, entryTotal, doneBefore, total);
					});
				}
				done++;
			}
		}

		/// <summary>
		/// Extract a single entry by full name into destDir. Destination directories are
		/// created if needed.
		/// </summary>
		public static void ExtractEntry(ZipArchive archive, string entryName, string destDir, ZipProgress progress = null) {
			ZipArchiveEntry entry = archive.GetEntry(entryName);
			if (entry == null) throw new FileNotFoundException("Zip entry not found: " + entryName);

			System.IO.Directory.CreateDirectory(destDir);
			string destRoot = System.IO.Path.GetFullPath(destDir + System.IO.Path.DirectorySeparatorChar);
			string destPath = ResolveEntryPath(destDir, destRoot, entryName);
			string parent = System.IO.Path.GetDirectoryName(destPath);
			if (!string.IsNullOrEmpty(parent)) System.IO.Directory.CreateDirectory(parent);
			// A single extraction reports itself as entry 0 of 1.
			CopyEntryToFile(entry, destPath, progress == null ? (Action<long, long>)null : (entryDone, entryTotal) => {
				progress(entryDone, entryTotal, 0, 1);
			});
		}

		/// <summary>
		/// Resolve an entry name to a filesystem path, refusing to escape destDir.
		/// </summary>
		private static string ResolveEntryPath(string destDir, string root, string entryName) {
			// GetFullPath collapses ".." segments, so "../x" resolves outside the root and fails
			// the prefix test. The comparison is ordinal and case-sensitive.
			string candidate = System.IO.Path.GetFullPath(System.IO.Path.Combine(destDir, entryName));
			if (!candidate.StartsWith(root, StringComparison.Ordinal)) {
				throw new IOException("Zip entry \"" + entryName + "\" extracts outside the target directory \"" + destDir + "\".");
			}
			return candidate;
		}

		/// <summary>
		/// Stream-copy an entry to disk with optional progress reporting.
		/// </summary>
		private static void CopyEntryToFile(ZipArchiveEntry entry, string destPath, Action<long, long> onBytes) {
			// This is the uncompressed size, which matches the bytes counted below.
			long total = entry.Length;
			using (Stream src = entry.Open())
			using (FileStream dst = new FileStream(destPath, FileMode.Create, FileAccess.Write)) {
				// The buffer size of 81920 bytes stays under the 85000-byte large object heap
				// threshold.
				byte[] buf = new byte[81920];
				long done = 0;
				int got;
				while ((got = src.Read(buf, 0, buf.Length)) > 0) {
					dst.Write(buf, 0, got);
					done += got;
					if (onBytes != null) onBytes(done, total);
				}
			}
		}

		/// <summary>
		/// Add a text entry to an archive. Never calls CreateEntry with a back-slash in the
		/// name and always uses UTF-8.
		/// </summary>
		public static ZipArchiveEntry AddText(ZipArchive archive, string entryName, string content) {
			ZipArchiveEntry entry = archive.CreateEntry(NormalizeEntryName(entryName), CompressionLevel.Optimal);
			using (Stream stream = entry.Open())
			using (StreamWriter writer = new StreamWriter(stream, Encoding.UTF8)) {
				writer.Write(content);
			}
			return entry;
		}

		/// <summary>
		/// Add a binary entry from an already-open stream. The source stream is disposed
		/// when done. When progress is supplied the callback fires per chunk copied.
		/// </summary>
		public static ZipArchiveEntry AddStream(ZipArchive archive, string entryName, Stream source, ZipProgress progress = null, int entriesDoneBefore = 0, int totalEntries = 0) {
			// The source is disposed even when CreateEntry or the copy throws.
			try {
				ZipArchiveEntry entry = archive.CreateEntry(NormalizeEntryName(entryName), CompressionLevel.Optimal);
				long total;
				// A non-seekable source reports a total of 0.
				try { total = source.Length; } catch (NotSupportedException) { total = 0; }
				using (Stream dst = entry.Open()) {
					byte[] buf = new byte[81920];
					long done = 0;
					int got;
					while ((got = source.Read(buf, 0, buf.Length)) > 0) {
						dst.Write(buf, 0, got);
						done += got;
						if (progress != null) progress(done, total, entriesDoneBefore, totalEntries);
					}
				}
				return entry;
			}
			finally {
				source.Dispose();
			}
		}

		/// <summary>
		/// Add a file entry from disk. Entry name defaults to the file's base name.
		/// </summary>
		public static ZipArchiveEntry AddFile(ZipArchive archive, string filePath, string entryName = null) {
			// By default the entry is placed at the archive root under the file name.
			if (entryName == null) entryName = System.IO.Path.GetFileName(filePath);
			return AddStream(archive, entryName, System.IO.File.OpenRead(filePath));
		}

		/// <summary>
		/// Add an entire directory tree to the root of the archive.
		/// </summary>
		public static void AddDirectory(ZipArchive archive, string sourceDir) {
			AddDirectoryRecursive(archive, sourceDir, "");
		}

		private static void AddDirectoryRecursive(ZipArchive archive, string dir, string prefix) {
			// Files are added before subdirectories. Each subdirectory gets an explicit entry
			// ending in '/', so empty folders are kept. No progress is reported here.
			foreach (string file in System.IO.Directory.GetFiles(dir)) {
				AddFile(archive, file, prefix + System.IO.Path.GetFileName(file));
			}
			foreach (string sub in System.IO.Directory.GetDirectories(dir)) {
				string entrySub = prefix + System.IO.Path.GetFileName(sub) + "/";
				archive.CreateEntry(NormalizeEntryName(entrySub));
				AddDirectoryRecursive(archive, sub, entrySub);
			}
		}
	}
}
