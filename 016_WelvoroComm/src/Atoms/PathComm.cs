/*
 * Resolves comma-separated object paths to lists of objects through SearchManager, with two levels
 * of caching. A static dictionary shared by all instances holds results keyed by path text or by
 * GUID; the static helpers write it on every lookup, but read it for paths only when useCached is
 * set. Each instance also keeps its last search result in m_pathComms, which FindObjects reuses
 * only when CachePaths is on. The instance's value is passed through Process before the output is
 * split on commas.
 */
using System;
using System.Collections.Generic;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using System.Linq;

namespace Welvoro.Comm.Atoms {
	public class PathComm : TemplateComm {
		public PathComm() {
			this.m_pathComms = new List<ICommBase>();
			this.IsDatabaseField = true;
			this.m_cachePaths = false;
			this.m_spec.AtomType = Welvoro.Comm.Specs.AtomSpecTypes.StringType;
		}

		public PathComm(string val): base(val) {
			this.m_pathComms = new List<ICommBase>();
			this.IsDatabaseField = true;
			this.m_cachePaths = false;
			this.m_spec.AtomType = Welvoro.Comm.Specs.AtomSpecTypes.StringType;
		}

		private bool m_cachePaths;
		private List<ICommBase> m_pathComms;

		[StateProperty(Welvoro.Comm.Base.FieldTypes.Boolean)]
		public bool CachePaths {
			get { return this.m_cachePaths; }
			set { this.m_cachePaths = value;}
		}

		/// <summary>
		/// GUID keys and path keys share this one dictionary, so ResetPathCache clears both kinds.
		/// </summary>
		private static Dictionary<string, List<ICommBase>> m_staticPaths = new Dictionary<string, List<ICommBase>>();

		#region Static member(s)
		public static IGuidComm GetFromGUID(string guid, ICommContext context) {
			// A cached entry is used only if it is an IGuidComm; otherwise a fresh lookup replaces
			// the entry, even when GetComm returns null.
			if(m_staticPaths.ContainsKey(guid) && m_staticPaths[guid].Count > 0) {
				ICommBase comm = m_staticPaths[guid][0];
				if(comm is IGuidComm) return (IGuidComm)comm;
			}

			IGuidComm result = GuidComm.GetComm(guid, context);
			m_staticPaths[guid] = new List<ICommBase>();
			m_staticPaths[guid].Add(result);

			return result;
		}

		public static T GetFromGUID<T>(string guid, ICommContext context) where T:IGuidComm {
			if(m_staticPaths.ContainsKey(guid) && m_staticPaths[guid].Count > 0 && m_staticPaths[guid][0] is T) {
				// Only a cached entry of type T is returned; otherwise a fresh lookup is made
				// below.
				return (T)m_staticPaths[guid][0];
			}
			ICommBase comm = GuidComm.GetComm(guid, context);
			if(comm is T) {
				m_staticPaths[guid] = new List<ICommBase>();
				m_staticPaths[guid].Add(comm);
				return (T)comm;
			}

			// A lookup result that is not a T is neither cached nor returned; callers get
			// default(T), which is null for reference types.
			return default(T);
		}

		public static void ResetPathCache() {
			m_staticPaths.Clear();
		}

		public static ICommBase FindObject(string path, ICommContext context) {
			return FindObject(path, false, false, context);
		}

		public static ICommBase FindObject(string path, bool useScript, bool useCached, ICommContext context) {
			if(!string.IsNullOrEmpty(path)) { 
				// Without useCached the entry is still overwritten below, so a later cached call
				// sees the latest result, including a null one.
				if(useCached && m_staticPaths.ContainsKey(path) && m_staticPaths[path].Count > 0) {
					return m_staticPaths[path][0];
				}

				PathComm pc = new PathComm(path);

				pc.ScriptEnabled = useScript;
				pc.DoNotReplaceVariablesBefore = !useScript;
				ICommBase result = pc.FindObject(context);
				m_staticPaths[path] = new List<ICommBase>();
				m_staticPaths[path].Add(result);

				return result;
			}

			return null;
		}

		public static List<ICommBase> FindObjects(string path, ICommContext context) {
			return FindObjects(path, false, false, context);
		}

		public static List<ICommBase> FindObjects(string path, bool useScript, bool useCached, ICommContext context) {
			if(useCached && m_staticPaths.ContainsKey(path) && m_staticPaths[path].Count > 0) {
				List<ICommBase> tlist = m_staticPaths[path];
				// The cached list is returned by reference, and List.Remove drops only the first
				// null it finds.
				tlist.Remove(null);
				return tlist;
			}

			List<ICommBase> result = new List<ICommBase>();
			if(!string.IsNullOrEmpty(path)) {
				PathComm pc = new PathComm(path);

				pc.ScriptEnabled = useScript;
				pc.DoNotReplaceVariablesBefore = !useScript;

				result = pc.FindObjects(context);
				// The list from the instance search is stored as is, so later changes to it show
				// through the cache.
				m_staticPaths[path] = result;
			}
			return result;
		}
		#endregion

		#region Public Methods
		[LaunchableMethod("Path")]
		public List<ICommBase> GetCachedPaths(ICommContext context) {
			return this.m_pathComms;
		}

		[LaunchableMethod("Path")]
		public void ClearCachedPaths(ICommContext context) {
			// Remove cached values
			this.m_pathComms.Clear();
		}

		[LaunchableMethod("Path")]
		public ICommBase FindObject(ICommContext context) {
			List<ICommBase> results = this.FindObjects(context);

			if (results.Count>0)
				return results[0];
			
			return null;
		}

		[LaunchableMethod("Path")]
		public List<ICommBase> FindObjects(ICommContext context) {
			// Check cache first
			if (CachePaths && this.m_pathComms.Count>0) {
				return this.m_pathComms;
			}
				
			List<ICommBase> result = new List<ICommBase>();
			
			string processed = Process(context);
			
			if (!string.IsNullOrEmpty(processed)) {

                    // For "a/b,c/d" two searches run and their results are appended in that order.
                    string[] pathlist = processed.Split(',');

                    foreach (string sub in pathlist)
                    {

                        result.AddRange(Welvoro.Comm.Singletons.SearchManager.Instance.UnscriptedPathSearch(sub, context));
                    }
			}

			// Stored even when CachePaths is off, so GetCachedPaths reports the latest search
			// either way.
			this.m_pathComms = result;

			return result;
		}

		[LaunchableMethod("Path")]
		public int GetNumPaths(ICommContext context) {
			string paths = Process(context);
			// Empty processed text still splits into one element, so this returns 1, not 0.
			return paths.Split(',').Length;
		}

		[LaunchableMethod("Path")]
		public string GetPathAt(int index, ICommContext context) {
			string paths = Process(context);

			string[] pathlist = paths.Split(',');

			if (pathlist.Length > index  && index>=0) {
				return pathlist[index];
			}
			
			return string.Empty;
		}

		[LaunchableMethod("Path")]
		public List<string> GetComponents(int index, ICommContext context) {
			string path = this.GetPathAt(index, context);

			// For "root/items/x" this yields three parts; an out-of-range index gives an empty
			// string, which yields a list holding one empty string.
			return path.Split('/').ToList();
		}
		#endregion
	}
}
