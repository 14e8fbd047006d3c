using System;
using System.Configuration;
using System.IO;
using System.Xml;

namespace Brinofen.Configuration
{
    /// <summary>
    /// Moves settings of the old format, an appSettings file beside the program, into the
    /// program's own .config file, reporting each step through MigrationStep.
    /// </summary>
    public class ConfigMigrator
    {
        private readonly string _configFile;

        public ConfigMigrator(string configFile)
        {
            _configFile = configFile;
        }

        public event EventHandler<MigrationStepEventArgs> MigrationStep;

        /// <summary>
        /// Copies every &lt;add key value&gt; of the given appSettings file into the .config file,
        /// replacing a value already there, stops the .config from naming the file and saves it.
        /// </summary>
        public void MigrateAppSettings(string appSettingsFile)
        {
            var map = new ExeConfigurationFileMap { ExeConfigFilename = _configFile };
            System.Configuration.Configuration configuration = ConfigurationManager.OpenMappedExeConfiguration(map, ConfigurationUserLevel.None);
            KeyValueConfigurationCollection settings = configuration.AppSettings.Settings;

            if (File.Exists(appSettingsFile))
            {
                var document = new XmlDocument();
                document.Load(appSettingsFile);
                foreach (XmlElement add in document.SelectNodes("/appSettings/add"))
                {
                    string key = add.GetAttribute("key");
                    settings.Remove(key);
                    settings.Add(key, add.GetAttribute("value"));
                    OnMigrationStep(string.Format("Moved setting '{0}' from {1} to {2}.", key, appSettingsFile, _configFile));
                }
            }
            else
            {
                OnMigrationStep(string.Format("{0} not found; no settings to move.", appSettingsFile));
            }

            configuration.AppSettings.File = string.Empty;
            configuration.Save(ConfigurationSaveMode.Modified);
            OnMigrationStep(string.Format("Saved {0}.", _configFile));
        }

        private void OnMigrationStep(string message)
        {
            EventHandler<MigrationStepEventArgs> handler = MigrationStep;
            if (handler != null)
                handler(this, new MigrationStepEventArgs(message));
        }
    }
}
