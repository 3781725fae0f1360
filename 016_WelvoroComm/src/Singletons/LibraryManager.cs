namespace Welvoro.Comm.Singletons
{
	// this class is intended to handle the loading of libraries and plugins as needed
	
	class LibraryManager
	{
		
		private static object syncRoot = new object();
		private static volatile LibraryManager m_instance;
		
		/// <summary>
		/// Lazily created with a private constructor, so Instance is the only way to get one.
		/// </summary>
		public static LibraryManager Instance
		{
			get
			{
				if (m_instance == null)
				{
					lock (syncRoot)
					{
						if (m_instance == null)
							m_instance = new LibraryManager();
					}
				}
				
				return m_instance;
			}
		}
		
		private LibraryManager()
		{

		}

	}
}
