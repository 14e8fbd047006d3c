using System.Configuration;

namespace Brinofen.Configuration
{
    public static class ConfigurationHelper
    {
        /// <summary>
        /// Gets the section of type T from the running program's .config file, registered under
        /// the type's name with a lower-case first letter (e.g. labourConfigurationSection);
        /// null when the file does not register it.
        /// </summary>
        public static T GetSection<T>() where T : ConfigurationSection
        {
            string name = typeof(T).Name;
            return MxAppSettingsBase.Provider.GetSection(char.ToLowerInvariant(name[0]) + name.Substring(1)) as T;
        }

        /// <summary>
        /// False while the .config file still takes its appSettings from another file (the old
        /// appSettings.config); ConfigMigrator moves them in.
        /// </summary>
        public static bool IsBaseConfigured()
        {
            return MxAppSettingsBase.ExeProvider.HoldsAppSettings;
        }
    }
}
