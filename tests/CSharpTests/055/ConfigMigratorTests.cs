/*
 * Checks that ConfigMigrator moves the settings from a separate appSettings file into the main
 * .config and drops the reference to that file. The test writes both files to a temporary folder,
 * runs the migration and reopens the config through ConfigurationManager to see what was saved. It
 * also counts the progress messages the migrator raises.
 */
using System;
using System.Collections.Generic;
using System.Configuration;
using System.IO;
using Brinofen.Configuration;
using Xunit;

namespace LiveLink.Tests.BrinofenConfiguration
{
    public class ConfigMigratorTests : IDisposable
    {
        private readonly string _folder = Path.Combine(Path.GetTempPath(), "cfg_" + Guid.NewGuid().ToString("N"));

        public ConfigMigratorTests()
        {
            Directory.CreateDirectory(_folder);
        }

        public void Dispose()
        {
            Directory.Delete(_folder, true);
        }

        [Fact]
        public void MigrateAppSettings_MovesTheOldFilesSettingsIntoTheConfig()
        {
            // As LiveLinkCore.Initialise runs it when the .config still names appSettings.config.
            string config = Path.Combine(_folder, "LiveLink.exe.config");
            string old = Path.Combine(_folder, "appSettings.config");
            // The config's appSettings points at the old file and already holds StoreID 1; the old
            // file has StoreID 17 and a POSType.
            File.WriteAllText(config, "<configuration><appSettings file=\"appSettings.config\"><add key=\"StoreID\" value=\"1\"/></appSettings></configuration>");
            File.WriteAllText(old, "<appSettings><add key=\"StoreID\" value=\"17\"/><add key=\"POSType\" value=\"Micros\"/></appSettings>");
            var steps = new List<string>();
            var migrator = new ConfigMigrator(config);
            // Each MigrationStep event adds its message, and three are expected.
            migrator.MigrationStep += (s, e) => steps.Add(e.Message);

            migrator.MigrateAppSettings(old);

            var map = new ExeConfigurationFileMap { ExeConfigFilename = config };
            var migrated = ConfigurationManager.OpenMappedExeConfiguration(map, ConfigurationUserLevel.None).AppSettings;
            // An empty File attribute means the config no longer refers to the old file. The old
            // file's StoreID 17 has replaced the config's own value of 1.
            Assert.Equal("", migrated.File);
            Assert.Equal("17", migrated.Settings["StoreID"].Value);
            Assert.Equal("Micros", migrated.Settings["POSType"].Value);
            Assert.Equal(3, steps.Count);
        }
    }
}
