/*
 * Keeps three user-scoped integer record limits, each defaulting to 1000, in the application
 * settings store. All access goes through the single Default instance, and edits persist only once
 * SaveConfiguration is called.
 */
using System.Configuration;

namespace Welvoro.CoolSim
{
    /// <summary>
    /// The user's record limits of the options form, kept in the user's settings file.
    /// </summary>
    public sealed class CoolSimConfiguration : ApplicationSettingsBase
    {
        /// <summary>
        /// Synchronized makes property access on the shared instance thread-safe. The cast is
        /// needed because Synchronized returns the SettingsBase type.
        /// </summary>
        private static readonly CoolSimConfiguration m_default = (CoolSimConfiguration)Synchronized(new CoolSimConfiguration());

        public static CoolSimConfiguration Default
        {
            get { return m_default; }
        }

        [UserScopedSetting, DefaultSettingValue("1000")]
        public int MaxSuperCriticalRecords
        {
            // The indexer key must match the property name, because the settings provider binds
            // stored values by that name.
            get { return (int)this["MaxSuperCriticalRecords"]; }
            set { this["MaxSuperCriticalRecords"] = value; }
        }

        [UserScopedSetting, DefaultSettingValue("1000")]
        public int MaxPropertyResultRecords
        {
            get { return (int)this["MaxPropertyResultRecords"]; }
            set { this["MaxPropertyResultRecords"] = value; }
        }

        [UserScopedSetting, DefaultSettingValue("1000")]
        public int MaxGeneralPropertyResultRecords
        {
            get { return (int)this["MaxGeneralPropertyResultRecords"]; }
            set { this["MaxGeneralPropertyResultRecords"] = value; }
        }

        public void SaveConfiguration()
        {
            Save();
        }
    }
}
