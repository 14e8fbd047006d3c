using System;
using System.Configuration;
using System.Globalization;

namespace Brinofen.Configuration
{
    /// <summary>
    /// Base of the typed settings classes: reads and writes the appSettings of the running
    /// program's .config file (the configuration file of the current AppDomain). A missing key
    /// gives the default passed in; a present key gives its stored value, even when empty.
    /// Changes stay in memory until Save writes them back to the file.
    /// </summary>
    public class MxAppSettingsBase
    {
        private static readonly object SyncRoot = new object();
        private static ExeConfigurationProvider _provider;

        /// <summary>
        /// The running program's configuration, opened on first use and again after Refresh.
        /// </summary>
        public static IConfigurationProvider Provider
        {
            get { return ExeProvider; }
        }

        internal static ExeConfigurationProvider ExeProvider
        {
            get
            {
                lock (SyncRoot)
                {
                    return _provider ?? (_provider = new ExeConfigurationProvider());
                }
            }
        }

        /// <summary>
        /// Drops unsaved changes and reads the .config file again.
        /// </summary>
        public static void Refresh()
        {
            lock (SyncRoot)
            {
                _provider = null;
            }
            ConfigurationManager.RefreshSection("appSettings");
        }

        /// <summary>
        /// Writes the changed settings back to the running program's .config file.
        /// </summary>
        public static void Save()
        {
            ExeProvider.Save();
            ConfigurationManager.RefreshSection("appSettings");
        }

        /// <summary>
        /// Stores the raw text of a setting, adding the key when it is missing.
        /// </summary>
        public static void SetSetting(string key, string value)
        {
            KeyValueConfigurationElement element = Provider.AppSettings[key];
            if (element == null)
                Provider.AppSettings.Add(key, value);
            else
                element.Value = value;
        }

        private static string GetSetting(string key)
        {
            KeyValueConfigurationElement element = Provider.AppSettings[key];
            return element == null ? null : element.Value;
        }

        public static string GetStringValue(string key)
        {
            return GetStringValue(key, null, false);
        }

        public static string GetStringValue(string key, string defaultValue)
        {
            return GetStringValue(key, defaultValue, false);
        }

        public static string GetStringValue(string key, bool encrypted)
        {
            return GetStringValue(key, null, encrypted);
        }

        /// <summary>
        /// Reads a string setting. <paramref name="encrypted"/> marks keys the program keeps
        /// enciphered; this build has no cipher, so such a value is read as it is stored, and
        /// SetStringValue with the same flag stores it unchanged.
        /// </summary>
        public static string GetStringValue(string key, string defaultValue, bool encrypted)
        {
            return GetSetting(key) ?? defaultValue;
        }

        public static void SetStringValue(string key, string value)
        {
            SetSetting(key, value);
        }

        public static void SetStringValue(string key, string value, bool encrypted)
        {
            SetSetting(key, value);
        }

        public static bool GetBooleanValue(string key, bool defaultValue)
        {
            bool value;
            return bool.TryParse(GetSetting(key), out value) ? value : defaultValue;
        }

        public static void SetBooleanValue(string key, bool value)
        {
            SetSetting(key, value.ToString());
        }

        public static int GetIntegerValue(string key)
        {
            return GetIntegerValue(key, 0);
        }

        public static int GetIntegerValue(string key, int defaultValue)
        {
            int value;
            return int.TryParse(GetSetting(key), NumberStyles.Integer, CultureInfo.InvariantCulture, out value) ? value : defaultValue;
        }

        public static void SetIntegerValue(string key, int value)
        {
            SetSetting(key, value.ToString(CultureInfo.InvariantCulture));
        }

        public static short GetShortValue(string key, short defaultValue)
        {
            short value;
            return short.TryParse(GetSetting(key), NumberStyles.Integer, CultureInfo.InvariantCulture, out value) ? value : defaultValue;
        }

        public static void SetShortValue(string key, short value)
        {
            SetSetting(key, value.ToString(CultureInfo.InvariantCulture));
        }

        public static double GetDoubleValue(string key, double defaultValue)
        {
            double value;
            return double.TryParse(GetSetting(key), NumberStyles.Float, CultureInfo.InvariantCulture, out value) ? value : defaultValue;
        }

        public static void SetDoubleValue(string key, double value)
        {
            SetSetting(key, value.ToString("R", CultureInfo.InvariantCulture));
        }
    }
}
