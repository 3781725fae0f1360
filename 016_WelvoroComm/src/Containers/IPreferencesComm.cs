/*
 * Declares the preference container, where each value is addressed by a group name and a value
 * name. Values are added through typed Add methods that take an overwrite flag and are read back
 * through the matching GetPreferenceAs getters. Whole ICommBase objects can be stored as well.
 * AddGroup creates groups, optionally with a visibility flag, and PreferencePath is the settable
 * location used with loading and saving.
 */
using Welvoro;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;

namespace Welvoro.Comm.Containers
{
	public interface IPreferencesComm : IContainerComm
	{
		string PreferencePath { get; set; }

		void CleanPreferences(ICommContext context);

		/// <summary>
		/// Has the same signature as InitializePreferences on IMainApplicationComm.
		/// </summary>
		void InitializePreferences(ICommContext context);

		/// <summary>
		/// Load the application Preferences from the path specified
		/// </summary>
		void LoadPreferences(ICommContext context);

		/// <summary>
		/// Saves any changes made to the application preferences.
		/// </summary>
		void SavePreferences(ICommContext context);

		ICommBase GetPreferenceObject(string group, string name, ICommContext context);

		/// <summary>
		/// Takes the same inputs as AddPreferenceObject but returns the group the object was added
		/// to, so a caller can keep working on that group without looking it up again.
		/// </summary>
		IPreferencesGroupComm AddPreferenceObjectGetGroup(string group, ICommBase comm, bool overwrite, ICommContext context);

		void AddPreferenceObject(string group, ICommBase comm, bool overwrite, ICommContext context);

		void AddPreferenceValue(string group, string name, object value, bool overwrite, ICommContext context);

		void AddPreferenceStringValue(string group, string name, string value, bool overwrite, ICommContext context);

		void AddPreferenceDoubleValue(string group, string name, double value, bool overwrite, ICommContext context);

		/// <summary>
		/// The double and integer overloads add a minimum and a maximum, and the widest double
		/// overload also carries a quantity and preferred units alongside that range.
		/// </summary>
		void AddPreferenceDoubleValue(string group, string name, double value, double minimum, double maximum, bool overwrite, ICommContext context);

		void AddPreferenceDoubleValue(string group, string name, double value, double minimum, double maximum, string quantity, string preferredUnits, bool overwrite, ICommContext context);
		
		void AddPreferenceIntegerValue(string group, string name, int value, bool overwrite, ICommContext context);

		void AddPreferenceIntegerValue(string group, string name, int value, int minimum, int maximum, bool overwrite, ICommContext context);

		void AddPreferenceBooleanValue(string group, string name, bool value, bool overwrite, ICommContext context);

		void AddPreferenceValueWithProperties(string group, string name, object value, IStateApplierContainer container, bool overwrite, ICommContext context);

		object GetPreferenceAsObject(string group, string name, ICommContext context);

		string GetPreferenceAsString(string group, string name, ICommContext context);

		double GetPreferenceAsDouble(string group, string name, ICommContext context);
		
		int GetPreferenceAsInt(string group, string name, ICommContext context);
		
		bool GetPreferenceAsBool(string group, string name, ICommContext context);

		bool HasPreference(string group, string name, ICommContext context);

		IPreferencesGroupComm AddGroup(string name, ICommContext context);

		IPreferencesGroupComm AddGroup(string name, bool visible, ICommContext context);

		bool GetIsParentVisible(string name, ICommContext context);
	}
}
