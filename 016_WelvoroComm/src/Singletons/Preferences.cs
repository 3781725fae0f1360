using System;
using System.Linq;
using System.IO;

using System.Collections.Generic;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Context;


namespace Welvoro.Comm.Singletons
{
	/* This preference manager doesn't do anything but uses an ini file and store the groups and values in
	 * a dictionary strucutre. */
	public sealed class Preferences // Singleton, thread safe, lazily instantiated 
	{
		/// <summary>
		/// Becomes the ini file name; changing it takes effect only on the next LoadPreferences.
		/// </summary>
		string m_appName; 
		/// <summary>
		/// Null until LoadPreferences runs. Every reader and writer below except SavePreferences
		/// dereferences it and throws before loading.
		/// </summary>
		IniFile m_iniFile;

		Preferences()
		{
			m_appName = "CommApp";
		}

		static volatile Preferences m_instance;
		static object syncRoot = new object();

		public static Preferences Instance
		{
			get
			{
				if (m_instance == null)
				{
					lock (syncRoot)
					{
						if (m_instance == null)
							m_instance = new Preferences();
					}
				}

				return m_instance;
			}
		}



		public string ApplicationName
		{
			get { return m_appName; }
			set
			{
				lock (syncRoot)
				{
					m_appName = value;				
				}
			}
		}

		public List<string> GetGroups()
		{
			// Section names of the loaded ini file.
			return m_iniFile.GetSections().ToList<string>();
		}

		public Dictionary<string, string> GetPreferences()
		{
			return GetPreferences("General");
		}

		public Dictionary<string, string> GetPreferences(string group)
		{
			// An unknown group gives null rather than an empty dictionary.
			if (m_iniFile.Keys.Contains(group))
				return m_iniFile[group];
			return null;
		}

		public bool IsLoaded()
		{
			return (m_iniFile != null);
		}

		public void LoadPreferences()
		{
			lock (syncRoot)
			{
				string path = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData);	// grabs the users preferences
				// The file is "<app name>.ini" directly under the user's roaming application data
				// folder, e.g. "...\AppData\Roaming\CommApp.ini".
				path = Path.Combine(path, m_appName + ".ini");	// add the name to the path
				// Replaces any previously loaded file, so unsaved changes are discarded.
				m_iniFile = new IniFile(path);
				m_iniFile.Load();
			}
		}

		/* This method should be 1. called whenever a value is changed in a live running program and
		 * 2. called when a program will exit to dispose.*/
		public void SavePreferences()
		{
			lock (syncRoot)
			{
				// Saving before anything is loaded does nothing.
				if (null != m_iniFile)
				{
					m_iniFile.Save();
				}
			}
		}

		/// <summary>
		/// Grabs the prefernece if there is one.
		/// </summary>
		/// <param name="group">Name of the group</param>
		/// <param name="name">Name of the prfernece</param>
		/// <returns>The value, or the empty string if there is no value</returns>
		/* This is a shorthand method to grab a value from a group, and return the empty string if
		 * there is no such thing*/
		public string GetPreferenceValue(string group, string name)
		{
			// Unlike GetPreferences, a missing group or key gives the empty string, not null.
			if (m_iniFile.Keys.Contains(group) && m_iniFile[group].ContainsKey(name))
			{
				return m_iniFile[group][name];
			}
			return string.Empty;
		}


		/// <summary>
		/// Adds a preference value
		/// </summary>
		/// <param name="name">The name of the kvp, such as "base dir"</param>
		/// <param name="defaultValue">A valid value such as "D:/Data"</param>
		/// <remarks>
		/// This method adds a key value pair to the "General" group. If the group doesn't exist this will create
		/// a new one. A key value pair that already exists is left unchanged.
		/// </remarks>
		public void AddPreference(string name, string defaultValue)
		{
			AddPreference("General", name, defaultValue);
		}

		public void AddPreference(string group, string name, string defaultValue)
		{
			lock (syncRoot)
			{
				// Creates the group on demand. Only a missing key is filled in, so an existing
				// value survives the default.
				if (!m_iniFile.Keys.Contains(group))
				{
					m_iniFile.Add(group);
				}
				if (!m_iniFile[group].ContainsKey(name))
				{
					m_iniFile[group][name] = defaultValue;
				}
			}
		}

		public void SetPreferenceValue(string group, string name, string value)
		{
			lock (syncRoot)
			{
				if (!m_iniFile.Keys.Contains(group))
				{
					m_iniFile.Add(group);
				}
				// Always overwrites, unlike AddPreference. Nothing is written to disk until
				// SavePreferences.
				m_iniFile[group][name] = value;
			}
		}
	}
}
