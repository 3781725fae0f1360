using System;
using System.Linq;
using System.Globalization;
using System.Collections.Generic;

namespace Welvoro.Comm.Singletons
{
	// Singleton, thread safe, laziliy initialized
	public sealed class Config
	{
		private NumberFormatInfo m_numProvider;
		private Dictionary<string, object> m_globalCache;
		private CultureInfo m_cultureInfo;

		private Config()
		{
			m_numProvider = new NumberFormatInfo();
			m_numProvider.NumberDecimalSeparator = ".";
			m_numProvider.NumberGroupSeparator = ",";
			// The empty name gives the invariant culture. A writable copy of it gets its number
			// format replaced so that the decimal separator is "." and the group separator is ",",
			// e.g. 1234.5 formats as "1,234.5" with N1.
			m_cultureInfo = (CultureInfo)CultureInfo.CreateSpecificCulture("").Clone();
			m_cultureInfo.NumberFormat = m_numProvider;
			m_globalCache = new Dictionary<string, object>();
		}

		private static object syncRoot = new object();
		private static volatile Config m_instance;
		
		public static Config Instance
		{
			get
			{
				if (m_instance == null)
				{
					lock (syncRoot)
					{
						if (m_instance == null)
							m_instance = new Config();
					}
				}

				return m_instance;
			}
		}

		public NumberFormatInfo NumberProvider
		{
			get { return m_numProvider; }
		}

		public CultureInfo InvariantCultureInfo
		{
			get { return m_cultureInfo; }
		}

		/// <summary>
		/// Returns null when the variable is not set.
		/// </summary>
		public string GetEnviroment(string environ)
		{
			return Environment.GetEnvironmentVariable(environ);
		}

		public bool HasGlobalItem(string item)
		{
			return m_globalCache.Keys.Contains(item);
		}

		public object GetGlobalItem(string item)
		{
			// Reads are not locked, while writes are; an unknown item gives null, the same as a
			// stored null.
			if (m_globalCache.Keys.Contains(item))
				return m_globalCache[item];
			return null;
		}

		public void SetGlobalItem(string item, object value)
		{
			lock (syncRoot)
			{
				// Overwrites any existing value for the key.
				m_globalCache[item] = value;
			}
		}

	}
}
