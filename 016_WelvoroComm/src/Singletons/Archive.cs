using Welvoro.Comm.Utils;

using System.IO.Compression;

namespace Welvoro.Comm.Singletons
{
	/// <summary>
	/// Basic singleton that provides access to archive functions in every application
	/// </summary>
	class Archive
	{
		private static object syncRoot = new object();
		private static volatile IArchive m_instance;
		
		/// <summary>
		/// Lazily creates an ArchiveProvider. The setter lets a different IArchive be swapped in,
		/// and setting it to null makes the next read create a new default.
		/// </summary>
		public static IArchive Instance
		{
			get
			{
				if (m_instance == null)
				{
					lock (syncRoot)
					{
						if (m_instance == null)
							m_instance = new ArchiveProvider();
					}
				}
				
				return m_instance;
			}
			set
			{
				lock (syncRoot)
				{
					m_instance = value;
				}
			}
		}
	}
}
