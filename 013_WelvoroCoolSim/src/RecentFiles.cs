using System;
using System.Collections.Generic;

namespace Welvoro.CoolSim
{
	/// <summary>
	/// Pure, UI-free helpers behind CoolSim's "recent files" list (the MRU list in the File menu).
	/// Every change to the list is one of these list transforms, so it stays testable: no WinForms, no file I/O here.
	/// Paths are compared case-insensitively.
	/// </summary>
	public static class RecentFiles
	{
		private static readonly char[] s_slashes = { '\\', '/' };

		/// <summary>Drops blanks and case-insensitive duplicates (keeping the first spelling), then caps at max.</summary>
		public static List<string> Clean(IEnumerable<string> paths, int max)
		{
			var list = new List<string>();
			var seen = new HashSet<string>(StringComparer.OrdinalIgnoreCase);
			foreach (string p in paths)
			{
				// Checked before adding, so a max of zero or less always yields an empty list.
				if (list.Count >= max) break;
				// Add is tried only for non-blank paths, and it returns false for a repeat, so the
				// first spelling wins and blanks are never recorded.
				if (!string.IsNullOrWhiteSpace(p) && seen.Add(p)) list.Add(p);
			}
			return list;
		}

		/// <summary>path at the top (other occurrences of it are removed), then capped at max.</summary>
		public static List<string> Push(IEnumerable<string> paths, string path, int max)
		{
			var all = new List<string>();
			// A blank path is skipped here and the list is only cleaned, not changed at the top.
			if (!string.IsNullOrWhiteSpace(path)) all.Add(path);
			all.AddRange(paths);
			return Clean(all, max);
		}

		/// <summary>Removes every occurrence of path (case-insensitive), keeping the rest in order, capped at max.</summary>
		public static List<string> Remove(IEnumerable<string> paths, string path, int max)
		{
			var kept = new List<string>();
			foreach (string p in paths)
				if (!string.Equals(p, path, StringComparison.OrdinalIgnoreCase))
					kept.Add(p);
			return Clean(kept, max);
		}

		/// <summary>The last path component ("declaration.ccp" from "ProjectD/simul/declaration.ccp"); input returned unchanged when there's no separator.</summary>
		public static string FileName(string path)
		{
			int i = lastSlash(path);
			return i < 0 ? path : path.Substring(i + 1);
		}

		/// <summary>The folder part without the trailing separator ("ProjectD/simul" from ".../simul/declaration.ccp"); "" for a bare file name.</summary>
		public static string Folder(string path)
		{
			int i = lastSlash(path);
			return i < 0 ? string.Empty : path.Substring(0, i);
		}

		/// <summary>The folder with all but its last two directories collapsed to an ellipsis ("…/b/c"); the folder itself when it has at most three directory components; "" for a bare file name.</summary>
		public static string ShortFolder(string path)
		{
			string folder = Folder(path);
			int i = lastSlash(folder);
			// Step back to the separator before the last directory: for "a/b/c/d" i moves from 5
			// to 3, so the tail kept is "/c/d".
			if (i > 0) i = folder.LastIndexOfAny(s_slashes, i - 1);
			// Keep the whole folder when fewer than two separators precede the cut, or when the
			// cut sits at index 0, so "a/b/c" and "/b/c" stay as they are.
			if (i <= 0 || lastSlash(folder.Substring(0, i)) < 0) return folder;
			return "…" + folder.Substring(i);
		}

		/// <summary>A recent-files menu item's text for candidate #index (0-based): file name with & doubled; "&1".."&9" access keys for the first nine.</summary>
		public static string MenuLabel(int index, string path)
		{
			string name = FileName(path).Replace("&", "&&");
			// Only indices 0 to 8 get an access key; "&" in the name is doubled so it shows
			// literally instead of marking a key.
			return index < 9 ? "&" + (index + 1) + " " + name : name;
		}

		private static int lastSlash(string path)
		{
			// Null and empty paths count as having no separator.
			return string.IsNullOrEmpty(path) ? -1 : path.LastIndexOfAny(s_slashes);
		}
	}
}
