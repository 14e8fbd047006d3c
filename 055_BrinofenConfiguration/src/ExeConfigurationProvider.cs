using System.Configuration;

namespace Brinofen.Configuration
{
    /// <summary>
    /// The IConfigurationProvider the program runs on: the .config file of the current AppDomain
    /// (LiveLink.exe.config for the service, T.dll.config under a test runner), opened for writing.
    /// </summary>
    internal sealed class ExeConfigurationProvider : IConfigurationProvider
    {
        private readonly System.Configuration.Configuration _configuration;

        public ExeConfigurationProvider()
        {
            _configuration = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None);
        }

        public KeyValueConfigurationCollection AppSettings
        {
            get { return _configuration.AppSettings.Settings; }
        }

        /// <summary>
        /// True when the appSettings are held in the .config file itself and not in a file it names.
        /// </summary>
        public bool HoldsAppSettings
        {
            get { return string.IsNullOrEmpty(_configuration.AppSettings.File); }
        }

        public object GetSection(string name)
        {
            return _configuration.GetSection(name);
        }

        public void Save()
        {
            _configuration.Save(ConfigurationSaveMode.Modified);
        }
    }
}
