using System;

using Welvoro.Comm.Utils;

namespace Welvoro.Comm.Singletons
{
	/// <summary>
	/// Basic singleton that provides access to general and common math functions in every application
	/// </summary>
	class Math
	{
		private static object syncRoot = new object();
		private static volatile IMath m_instance;
		
		/// <summary>
		/// Lazily creates a MathProvider. The setter swaps the IMath for every caller, and null
		/// makes the next read create a new default.
		/// </summary>
		public static IMath Instance
		{
			get
			{
				if (m_instance == null)
				{
					lock (syncRoot)
					{
						if (m_instance == null)
							m_instance = new MathProvider();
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
