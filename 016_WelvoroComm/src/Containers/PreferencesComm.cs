/*
 * Keeps user preferences as a tree of named groups, each holding typed value objects, and saves
 * that tree to and loads it from a file named after the current product with an .xml extension
 * under the roaming application-data folder. The file path is built lazily from the current
 * application's company and product names. LoadPreferences replaces all content with what it read
 * and resets every group's verified flag, so a group counts as verified again only once this run
 * adds to it. All Add methods end in AddPreferenceObjectGetGroup, which creates the group through
 * AddGroup. The typed getters read the raw value through GetPreferenceAsObject and fall back to a
 * default when a preference is missing. Group paths written with "/" are stored with "::" as
 * separator.
 */
using System;
using System.Collections.Generic;
using Welvoro.Comm.Base;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Context;
using System.IO;
using Welvoro.Comm.Extensions;
using System.Diagnostics;
using Welvoro.Comm.Singletons;

namespace Welvoro.Comm.Containers
{
    public class PreferencesComm : ContainerComm, IPreferencesComm
    {
        /// <summary>
        /// Full path of the preferences file; null until InitializePreferences runs or the setter
        /// assigns it.
        /// </summary>
        string m_prefPath;

        #region prefs path

        public string PreferencePath
        {

            get
            {
                // Builds the path on first read, but only when an application is current;
                // otherwise it returns whatever is stored, possibly null, for which File.Exists in
                // LoadPreferences reports false.
                if (string.IsNullOrEmpty(m_prefPath) && ApplicationManager.Instance.CurrentApplication != null)
                {
                    InitializePreferences(ApplicationManager.Instance.CurrentApplication.Session.CurrentContext);
                }

                return m_prefPath;
            }

            set { m_prefPath = value; }
        }

        [LaunchableMethod("Preferences")]
        public virtual void InitializePreferences(ICommContext context)
        {
            string applicationDataPath = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData);
            m_prefPath = System.IO.Path.Combine(applicationDataPath, System.IO.Path.Combine(context.CurrentApplication.GetCompanyName(), context.CurrentApplication.GetProductName() + ".xml"));
        }

        [LaunchableMethod("Preferences")]
        public virtual void CleanPreferences(ICommContext context)
        {
            // Contents are cleared before the file is removed; the field is read directly rather
            // than through PreferencePath, so if the path was never built no file is deleted.
            this.ClearAll();

            if (!String.IsNullOrEmpty(m_prefPath))
            {
                File.Delete(m_prefPath);
            }
        }

        #endregion

        [LaunchableMethod("Preferences")]
        public virtual void LoadPreferences(ICommContext context)
        {
            // Clearing first means a missing or empty file, or one that does not load as
            // preferences, leaves the container empty rather than holding stale entries.
            ClearAll();

            // A zero-length file is treated like a missing one and never reaches the loader.
            if (!File.Exists(PreferencePath) || new FileInfo(PreferencePath).Length == 0)
            {
                return;
            }

            ICommBase loadedPref = CommFactory.LoadCommFromDisk(PreferencePath, context);

            if (loadedPref == null || !(loadedPref is IPreferencesComm))
            {
                return;
            }

            // The loaded object's whole state is copied into this instance, so this same object
            // keeps serving as the preferences container.
            State = loadedPref.State;

            // Every loaded group starts unverified; AddGroup and AddPreferenceObjectGetGroup set
            // the flag again for groups this run touches, and the group's GetIsAvailableForViewer
            // depends on it.
            foreach (var preferenceGroup in GetCommChildren<IPreferencesGroupComm>(false))
            {
                preferenceGroup.IsVerified = false;
            }

            // Save the prefs path in an environment variable to be read later.
            Environment.SetEnvironmentVariable("WELVORO_RUNNING_PREFERENCES_" + context.CurrentMainApplication.Name.ToUpper(), PreferencePath);
        }

        [LaunchableMethod("Preferences")]
        public virtual void SavePreferences(ICommContext context)
        {
            try
            {
                // The file's folder is created when missing so that the save below has somewhere
                // to write.
                if (!System.IO.Directory.Exists(System.IO.Path.GetDirectoryName(this.PreferencePath)))
                {
                    try
                    {
                        System.IO.Directory.CreateDirectory(System.IO.Path.GetDirectoryName(this.PreferencePath));
                    }
                    catch (System.IO.IOException exec)
                    {
                        // A directory failure is rethrown as a new IOException carrying only the
                        // message, which the outer catch then handles like any other error.
                        throw new System.IO.IOException(exec.Message);
                    }
                }
                CommFactory.SaveCommToDisk(PreferencePath, this, context);
            }
            catch (Exception ex)
            {
                // Any failure while saving is swallowed: the exception chain is appended to a log
                // file at a fixed path, errors writing that log are ignored as well, and the
                // caller gets no sign that the save failed.
                try
                {
                    using (var sw = new System.IO.StreamWriter(@"C:\Exception.txt", true))
                    {
                        sw.WriteLine("-----------------------------------------------------------------------------");
                        sw.WriteLine("Date : " + DateTime.Now.ToString());
                        sw.WriteLine();

                        // Walks the InnerException chain outermost first, writing type, message
                        // and stack trace for each level.
                        while (ex != null)
                        {
                            sw.WriteLine(ex.GetType().FullName);
                            sw.WriteLine("Message : " + ex.Message);
                            sw.WriteLine("StackTrace : " + ex.StackTrace);

                            ex = ex.InnerException;
                        }
                    }
                }
                catch (IOException)
                {
                }
                catch (UnauthorizedAccessException)
                {
                }
            }
        }

        [LaunchableMethod("Preferences")]
        public virtual ICommBase GetPreferenceObject(string group, string name, ICommContext context)
        {
            if (HasPreference(group, name, context))
            {
                // HasPreference normalized only its own copy of group, so the replacement is
                // repeated before indexing; e.g. "View/Grid" becomes "View::Grid".
                group = group.Replace("/", "::");
                return ((IPreferencesGroupComm)this[group])[name];
            }

            return null;
        }

        public virtual IPreferencesGroupComm AddPreferenceObjectGetGroup(string group, ICommBase comm, bool overwrite, ICommContext context)
        {
            // A new group is created visible, subject to its parents, and an existing one is
            // returned with its flags unchanged.
            IPreferencesGroupComm groupcomm = AddGroup(group, context);

            // A null preference or one without a name can't be keyed inside the group, so it goes
            // to the warning branch.
            if (comm != null && !string.IsNullOrEmpty(comm.Name))
            {
                groupcomm.IsVerified = true;

                // Without overwrite an existing entry of the same name is kept and the new object
                // is dropped, but the name is still marked verified below.
                if (groupcomm[comm.Name] == null) //no preference for a group exist
                {
                    groupcomm.Add(comm);
                }
                else if (overwrite)
                {
                    // Removing before adding keeps the group from holding two children of one
                    // name.
                    groupcomm.Remove(comm.Name);
                    groupcomm.Add(comm);
                }
                groupcomm.MarkAsVerified(comm.Name, context);
            }
            else
            {
                ((MessageLibrary)((IContainerComm)context.CurrentApplication)["Messages"]).AddWarning("Cannot Add Preference", $"Cannot add preference <NULL> to {group}.", context);
                // comm may itself be null here, so its name is read null-conditionally.
                groupcomm.MarkAsUnverified(comm?.Name, context);
            }

            // Two fixed group names are always hidden, even if AddGroup just made them visible;
            // the test uses the group string as passed, before "/" is replaced.
            if (group == "RSF" || group == "CoolSim RSF")
            {
                groupcomm.Visible = false;
            }

            return groupcomm;
        }

        [LaunchableMethod("Preferences")]
        public virtual void AddPreferenceObject(string group, ICommBase comm, bool overwrite, ICommContext context)
        {
            AddPreferenceObjectGetGroup(group, comm, overwrite, context);
        }

        [LaunchableMethod("Preferences")]
        public virtual void AddPreferenceValue(string group, string name, object value, bool overwrite, ICommContext context)
        {
            ICommBase commValue = CommFactory.ConvertToComm(value);

            // The converted value takes the preference name, since that name is its key inside the
            // group.
            commValue.Name = name;

            AddPreferenceObject(group, commValue, overwrite, context);
        }

        [LaunchableMethod("Preferences")]
        public virtual void AddPreferenceValueWithProperties(string group, string name, object value, IStateApplierContainer container, bool overwrite, ICommContext context)
        {
            ICommBase commValue = CommFactory.ConvertToComm(value);

            commValue.Name = name;

            // The container's state is applied before adding, so the stored object already carries
            // those properties; if an entry exists and overwrite is false, this prepared object is
            // discarded.
            container.ApplyState(context, commValue, true);

            AddPreferenceObject(group, commValue, overwrite, context);
        }

        [LaunchableMethod("Preferences")]
        public virtual void AddPreferenceStringValue(string group, string name, string value, bool overwrite, ICommContext context)
        {
            AddPreferenceValue(group, name, value, overwrite, context);
        }

        public virtual void AddPreferenceDoubleValue(string group, string name, double value, bool overwrite, ICommContext context)
        {
            AddPreferenceValue(group, name, value, overwrite, context);
        }

        [LaunchableMethod("Preferences")]
        public virtual void AddPreferenceDoubleValue(string group, string name, double value, double minimum, double maximum, string quantity, string preferredUnits, bool overwrite, ICommContext context)
        {
            // Besides the range, this overload records the quantity and preferred units on the
            // value.
            var commValue = new DoubleComm(value, quantity, preferredUnits);

            commValue.RangeMin = minimum;
            commValue.RangeMax = maximum;
            commValue.Name = name;

            AddPreferenceObject(group, commValue, overwrite, context);
        }

        public virtual void AddPreferenceDoubleValue(string group, string name, double value, double minimum, double maximum, bool overwrite, ICommContext context)
        {
            // Without this, an existing entry of another type under this name would be kept;
            // forcing overwrite replaces it with a DoubleComm, while an existing DoubleComm is
            // still left in place.
            if (!overwrite)
            {
                var groupComm = AddGroup(group, context);
                if ((groupComm[name] != null) && !(groupComm[name] is DoubleComm))
                {
                    overwrite = true;
                }
            }

            var comm = new DoubleComm(value);

            comm.RangeMin = minimum;
            comm.RangeMax = maximum;
            comm.Name = name;

            AddPreferenceObject(group, comm, overwrite, context);
        }

        public virtual void AddPreferenceIntegerValue(string group, string name, int value, bool overwrite, ICommContext context)
        {
            AddPreferenceValue(group, name, value, overwrite, context);
        }

        [LaunchableMethod("Preferences")]
        public virtual void AddPreferenceIntegerValue(string group, string name, int value, int minimum, int maximum, bool overwrite, ICommContext context)
        {
            // Same check as the ranged double overload: a same-named entry that is not an
            // IntegerComm is replaced even without overwrite.
            if (!overwrite)
            {
                var groupComm = AddGroup(group, context);
                if ((groupComm[name] != null) && !(groupComm[name] is IntegerComm))
                {
                    overwrite = true;
                }
            }

            var comm = new IntegerComm(value);

            comm.RangeMin = minimum;
            comm.RangeMax = maximum;
            comm.Name = name;

            AddPreferenceObject(group, comm, overwrite, context);
        }

        [LaunchableMethod("Preferences")]
        public virtual void AddPreferenceBooleanValue(string group, string name, bool value, bool overwrite, ICommContext context)
        {
            AddPreferenceValue(group, name, value, overwrite, context);
        }

        public virtual object GetPreferenceAsObject(string group, string name, ICommContext context)
        {
            ICommBase commVal = GetPreferenceObject(group, name, context);
            // Only atom values have a raw value; a missing preference or a nested container gives
            // null.
            if (commVal != null && commVal is IAtomComm)
            {
                return ((IAtomComm)commVal).RawValue;
            }

            return null;
        }

        [LaunchableMethod("Preferences")]
        public virtual string GetPreferenceAsString(string group, string name, ICommContext context)
        {
            object commVal = GetPreferenceAsObject(group, name, context);
            // Strings come back as stored, an atom raw value gives its display text, and anything
            // else, such as a number or boolean, gives String.Empty.
            if (commVal is string)
            {
                return commVal as string;
            }
            else if (commVal is IAtomComm)
            {
                return ((IAtomComm)commVal).DisplayValue;
            }

            return String.Empty;
        }

        [LaunchableMethod("Preferences")]
        public virtual double GetPreferenceAsDouble(string group, string name, ICommContext context)
        {
            object commVal = GetPreferenceAsObject(group, name, context);
            // An int widens to double, e.g. a stored 3 returns 3.0; missing, boolean or string
            // values return 0.
            if (commVal is int)
            {
                return (double)(int)commVal;
            }
            else if (commVal is double)
                return (double)commVal;

            return 0;
        }

        [LaunchableMethod("Preferences")]
        public virtual double GetPreferenceAsDouble(string group, string name, string units, ICommContext context)
        {
            object commVal = GetPreferenceAsObject(group, name, context);
            if (commVal is int)
            {
                return (double)(int)commVal;
            }
            else if (commVal is double)
                return (double)commVal;

            return 0;
        }

        [LaunchableMethod("Preferences")]
        public virtual int GetPreferenceAsInt(string group, string name, ICommContext context)
        {
            object commVal = GetPreferenceAsObject(group, name, context);
            // A stored double is truncated toward zero by the cast: 2.9 gives 2 and -2.9 gives -2.
            if (commVal is int)
            {
                return (int)commVal;
            }
            else if (commVal is double)
                return (int)((double)commVal);

            return 0;
        }

        [LaunchableMethod("Preferences")]
        public virtual bool GetPreferenceAsBool(string group, string name, ICommContext context)
        {
            object commVal = GetPreferenceAsObject(group, name, context);
            // Missing and non-boolean values both read as false; HasPreference tells the cases
            // apart.
            if (commVal is bool)
            {
                return (bool)commVal;
            }

            return false;
        }

        [LaunchableMethod("Preferences")]
        public virtual bool HasPreference(string group, string name, ICommContext context)
        {
            group = group.Replace("/", "::");
            // A child stored under the group key that is not a preferences group counts as absent.
            return (this[group] is IPreferencesGroupComm && ((IPreferencesGroupComm)this[group])[name] != null);
        }

        public virtual IPreferencesGroupComm AddGroup(string name, ICommContext context)
        {
            name = name.Replace("/", "::");
            // An existing group comes back untouched; only a new one goes through the overload
            // that sets Visible and IsVerified.
            if (this[name] == null)
            {
                return AddGroup(name, true, context);
            }
            else
            {
                return (IPreferencesGroupComm)this[name];
            }
        }

        [LaunchableMethod("Preferences")]
        public virtual IPreferencesGroupComm AddGroup(string name, bool visible, ICommContext context)
        {
            name = name.Replace("/", "::");
            if (this[name] == null)
            {
                Add(name, new PreferencesGroupComm());
            }

            IPreferencesGroupComm prefGroup = ((IPreferencesGroupComm)this[name]);
            // The requested visibility holds only if no group whose name is a prefix of this one
            // is hidden; every call also marks the group verified, existing or new.
            prefGroup.Visible = visible && GetIsParentVisible(name, context);
            prefGroup.IsVerified = true;

            return prefGroup;
        }

        // Checks that the parent groups are visible

        public virtual bool GetIsParentVisible(string name, ICommContext context)
        {
            // Null or empty names and names without a separator have no parents and count as
            // visible.
            if (!string.IsNullOrEmpty(name))
            {
                if (name.Contains("/") || name.Contains("::"))
                {
                    name = name.Replace("/", "::");
                    var prefGroups = GetCommChildren<IPreferencesGroupComm>(false);

                    foreach (var prefGroup in prefGroups)
                    {
                        // Matching is a plain string prefix on the normalized name:
                        // "Display::Colors" is hidden by a hidden "Display" group, and also by a
                        // hidden "Disp" group. A group's name is a prefix of itself, so a hidden
                        // group of exactly this name also gives false.
                        if (name.StartsWith(prefGroup.Name) && !prefGroup.Visible)
                            return false;

                    }
                }
            }
            return true;
        }
    }
}
