using System;
using System.Collections.Generic;
using System.Reflection;


namespace Welvoro.Comm.Singletons
{
	//
	// So, this just deals with an error if an assembly doesn't load
	/* it doesn't really do anything except deal with the error and try to behave if there is one
	 */
	class AssemblyHandler
	{
		/// <summary>
		/// Directories are collected but the resolve handler ignores them.
		/// </summary>
		private List<string> directories;
		private static object syncRoot = new object();
		private static volatile AssemblyHandler m_instance;

		public static AssemblyHandler Instance
		{
			get
			{
				if (m_instance == null)
				{
					lock (syncRoot)
					{
						if (m_instance == null)
							m_instance = new AssemblyHandler();
					}
				}

				return m_instance;
			}
		}

		private AssemblyHandler()
		{
			directories = new List<string>();
			// Hooked once for the process's domain when the singleton is first created, and never
			// unhooked.
			AppDomain.CurrentDomain.AssemblyResolve += new ResolveEventHandler(MyResolveEventHandler);
		}

		public void AddDirectory(string dir)
		{
			// The check runs outside the lock, so two callers could both add the same directory.
			if (!directories.Contains(dir))
			{
				lock (syncRoot)
				{
					directories.Add(dir);
				}
			}
		}

		private Assembly MyResolveEventHandler(object sender, ResolveEventArgs args)
		{
			// Returning null means this handler never resolves anything and leaves the default
			// failure in place.
			return null;
		}
	}
}
