/*
 * Keeps one process-wide registry of IApplicationComm objects keyed by a thread id, plus the key
 * of the current application. AddApplication and RemoveApplicationByThreadId change the registry
 * under one shared lock, and a null or empty thread id stands for the main key. Reading
 * CurrentApplication when no current key is set and nothing is registered creates a
 * MainApplicationComm named "Application" and registers it under the main key, so callers need not
 * add one first.
 */
using System.Collections.Generic;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;

namespace Welvoro.Comm.Singletons
{
	// Singleton, thread safe, lazily initialized 
	public sealed class ApplicationManager
	{
		/// <summary>
		/// Maps a thread id to its application. m_appIds holds the same keys in the order they were
		/// first added, and the CurrentApplication setter and removal both rely on that order.
		/// </summary>
		Dictionary<string, IApplicationComm> m_applications;
		List<string> m_appIds;
		/// <summary>
		/// Key of the current application, or the empty string while none is set.
		/// </summary>
		string m_currentApplication;

		/// <summary>
		/// Key used for the main application and for any null or empty thread id passed to add or
		/// lookup.
		/// </summary>
		public const string c_MainAppName = "Main";

		private ApplicationManager()
		{
			m_applications = new Dictionary<string, IApplicationComm>();
			m_appIds = new List<string>();
			m_currentApplication = string.Empty;
		}

		private static volatile ApplicationManager m_instance;
		private static object syncRoot = new object();

		public static ApplicationManager Instance
		{
			get
			{
				if (m_instance == null)
				{
					lock (syncRoot)
					{
						if (m_instance == null)
							m_instance = new ApplicationManager();
					}
				}

				return m_instance;
			}
		}

		public IApplicationComm CurrentApplication
		{
			get
			{
				if (string.IsNullOrEmpty(m_currentApplication))
				{
					// need to create main application
					lock (syncRoot)
					{
						if (m_applications.Count == 0)
						{
							ApplicationComm main = new MainApplicationComm();
							main.Name = "Application";
							// AddApplication takes syncRoot again. Monitor locks are reentrant on
							// the same thread, so this call does not block, and it also sets the
							// current key because it is still empty.
							AddApplication(main, c_MainAppName);
							m_currentApplication = c_MainAppName;
						}
					}
				}
				return m_applications[m_currentApplication];
			}
			set
			{
				lock (syncRoot)
				{
					int i = 0;
					// Finds the application by reference, walking keys in insertion order. If one
					// object is registered under two ids, the earlier id wins.
					for (; i < m_applications.Count; ++i)
					{
						if (m_applications[m_appIds[i]] == value)
						{
							break;
						}
					}
					m_currentApplication = m_appIds[i];
				}
			}
		}

		public IApplicationComm GetApplicationByThreadId(string id)
		{
			if (string.IsNullOrEmpty(id))
				id = c_MainAppName;
			if (m_appIds.Contains(id))
			{
				return m_applications[id];
			}
			return null;
		}

		public void RemoveApplicationByThreadId(string id)
		{
			lock (syncRoot)
			{
				if (m_appIds.Contains(id))
				{
					m_appIds.Remove(id);
					m_applications.Remove(id);
					// When the current application is removed, the earliest remaining key becomes
					// current. For example, with keys [Main, T1], removing Main leaves T1 current.
					if (m_currentApplication == id)
						m_currentApplication = m_appIds.Count > 0 ? m_appIds[0] : string.Empty;
				}
			}
		}

		public void AddApplication(IApplicationComm application, string threadId)
		{
			lock (syncRoot)
			{
				if (string.IsNullOrEmpty(threadId))
					threadId = c_MainAppName;
				if (string.IsNullOrEmpty(m_currentApplication))
				{
					m_currentApplication = threadId;
				}
				// The first application added becomes current. A repeated threadId replaces the
				// dictionary entry and keeps its place in m_appIds.
				if (!m_applications.ContainsKey(threadId))
					m_appIds.Add(threadId);
				m_applications[threadId] = application;
			}
		}

		public CBPair<List<string>, Dictionary<string, IApplicationComm>> GetApplications()
		{
			return new CBPair<List<string>, Dictionary<string, IApplicationComm>>(m_appIds, m_applications);
		}

		public IApplicationComm GetApplicationByName(string name)
		{
			foreach (IApplicationComm app in m_applications.Values)
			{
				if (app.Name == name)
					return app;
			}
			return null;
		}
	}
}
