using Welvoro.Comm.Utils;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Context;

namespace Welvoro.Comm.Singletons
{
	/// <summary>
	/// DatabaseManager is a singleton manager for a database connector that provides static access for 
	/// every database query in the Comm project. Call Provider = some IDataConnect implementation to replace the
	/// one used for most queries.
	/// </summary>
	/// <remarks>
	/// It is polite to return the provider to the firebird connect provider, however, this DatabaseManager does not enfore this.
	/// </remarks>
	public class DatabaseManager
	{
		//private Singleton and private constructor
		// Singleton, thread safe, lazily initialized
		
		private IDatabaseConnect m_connectionProvider;
		private static object syncRoot = new object();
		private static volatile DatabaseManager m_instance;

		public static DatabaseManager Instance
		{
			get
			{
				if (m_instance == null)
				{
					lock (syncRoot)
					{
						if (m_instance == null)
							m_instance = new DatabaseManager();
					}
				}
				return m_instance;
			}
		}

		/// <summary>
		/// Every query run through this manager uses whatever provider is set at call time,
		/// including null if it was assigned null.
		/// </summary>
		public IDatabaseConnect Provider
		{
			get
			{
				return m_connectionProvider;
			}
			set
			{
				m_connectionProvider = value;
			}
		}

		private DatabaseManager() // in other languages, you might make an interface and proceed to provide different solutions. here, you can just swap the active one in/out
		{
			m_connectionProvider = new FirebirdDatabaseHandler();
		}

	}
}
