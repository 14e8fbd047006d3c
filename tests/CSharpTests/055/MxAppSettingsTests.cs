/*
 * Checks the settings getters and setters over the running process's .config, which the tests
 * rewrite. The constructor keeps the file's text and refreshes the cached settings, and Dispose
 * restores or deletes the file and refreshes again, so each test starts from the same file.
 * Getters fall back to their defaults for missing or unparsable keys. SetSetting and the property
 * setters change the cached values, Save writes them to disk, and Refresh drops whatever was not
 * saved.
 */
using System;
using System.IO;
using System.Linq;
using Brinofen.Configuration;
using Brinofen.Configuration.Labour;
using Xunit;

namespace LiveLink.Tests.BrinofenConfiguration
{
    /// <summary>
    /// The settings classes over the running program's .config: under the xunit runner that is
    /// this test assembly's own .config. Classes that touch it share one collection.
    /// </summary>
    [Collection("RunningConfig")]
    public class MxAppSettingsTests : IDisposable
    {
        private static readonly string ConfigFile = AppDomain.CurrentDomain.SetupInformation.ConfigurationFile;
        /// <summary>
        /// This is null when no file existed, in which case Dispose deletes the file instead of
        /// restoring it.
        /// </summary>
        private readonly string _original = File.Exists(ConfigFile) ? File.ReadAllText(ConfigFile) : null;

        public MxAppSettingsTests()
        {
            // Drops the cached settings so values left by an earlier test or by earlier file
            // contents are not seen.
            MxAppSettingsBase.Refresh();
        }

        public void Dispose()
        {
            if (_original == null) File.Delete(ConfigFile); else File.WriteAllText(ConfigFile, _original);
            MxAppSettingsBase.Refresh();
        }

        [Fact]
        public void MissingKeys_ReadAsTheGettersDefaults()
        {
            // A missing key gives _KeyExists false, and each getter returns its own default: true,
            // false, an empty string, null and 0 here.
            Assert.False(MxAppSettings.GetDailyReportsFromCache_KeyExists);
            Assert.True(MxAppSettings.GetDailyReportsFromCache);
            Assert.False(MxAppSettings.PosIncludesTax);
            Assert.Equal("", MxAppSettings.ReportPortalDomain);
            Assert.Null(MxAppSettings.ForecastConnectionString);
            Assert.Equal(0, MxAppSettings.PartnerLogonMaximumAgeOfRequest);
        }

        [Fact]
        public void PresentKeys_AreParsedAndWinOverDefaultsEvenWhenEmpty()
        {
            // Raw text as 056 writes the lines the server sends (SetSetting).
            MxAppSettingsBase.SetSetting("GetDailyReportsFromCache", "False");
            // SetSetting takes raw text, and "42" parses as an integer.
            MxAppSettingsBase.SetSetting("PartnerLogonMaximumAgeOfRequest", "42");
            // An empty value still counts as present, so ReportPortalDomain_KeyExists is true and
            // the empty string is returned, not a default.
            MxAppSettingsBase.SetSetting("ReportPortalDomain", "");
            MxAppSettingsBase.SetSetting("Rate", "7.5");

            Assert.True(MxAppSettings.GetDailyReportsFromCache_KeyExists);
            Assert.False(MxAppSettings.GetDailyReportsFromCache);
            Assert.Equal(42, MxAppSettings.PartnerLogonMaximumAgeOfRequest);
            Assert.True(MxAppSettings.ReportPortalDomain_KeyExists);
            Assert.Equal("", MxAppSettings.ReportPortalDomain);
            // The generic readers take the default as their second argument, and the parsable 7.5
            // wins over 7.
            Assert.Equal(7.5, MxAppSettingsBase.GetDoubleValue("Rate", 7));
        }

        [Fact]
        public void UnparsableValues_FallBackToTheDefault()
        {
            // "yes" is not a boolean text, so the getter returns its default of true; "12x" does
            // not parse either, so 14 is returned.
            MxAppSettingsBase.SetSetting("GetDailyReportsFromCache", "yes");
            MxAppSettingsBase.SetSetting("Count", "12x");

            Assert.True(MxAppSettings.GetDailyReportsFromCache);
            Assert.Equal(14, MxAppSettingsBase.GetIntegerValue("Count", 14));
        }

        [Fact]
        public void Setters_ReplaceAnExistingValueAndSaveWritesThemToTheFile()
        {
            // Setting a key twice keeps only the latest value.
            MxAppSettings.ReportPrefix = "first";
            MxAppSettings.ReportPrefix = "second";
            MxAppSettings.TempReportFolder = "unsaved";
            MxAppSettingsBase.Save();
            MxAppSettings.PosIncludesTax = true;   // set after Save: Refresh drops it

            // Refresh rereads the file: the values set before Save remain, and PosIncludesTax, set
            // after it, is gone.
            MxAppSettingsBase.Refresh();

            Assert.Contains("second", File.ReadAllText(ConfigFile));
            Assert.Equal("second", MxAppSettings.ReportPrefix);
            Assert.Equal("unsaved", MxAppSettings.TempReportFolder);
            Assert.False(MxAppSettings.PosIncludesTax_KeyExists);
        }

        [Fact]
        public void GetSection_FindsTheRuleSectionRegisteredUnderItsCamelCaseName()
        {
            // Replaces the whole config with one section registered under its camel-case name. The
            // active ruleset Std uses StringBuilder and has one rule group of type Version, both
            // ordinary loadable framework types.
            File.WriteAllText(ConfigFile,
                "<configuration><configSections>" +
                "<section name=\"labourConfigurationSection\" type=\"Brinofen.Configuration.Labour.LabourConfigurationSection, Brinofen.Configuration\"/>" +
                "</configSections>" +
                "<labourConfigurationSection activeRuleset=\"Std\" version=\"3\"><rulesets>" +
                "<add name=\"Other\" type=\"System.Object\"/>" +
                "<add name=\"Std\" type=\"System.Text.StringBuilder\"><ruleGroups><add name=\"Breaks\" type=\"System.Version\"/></ruleGroups></add>" +
                "</rulesets></labourConfigurationSection></configuration>");
            // The section is only read from the new file text after a Refresh.
            MxAppSettingsBase.Refresh();

            // GetSection locates the section under the camel-case form of the type's name.
            var section = ConfigurationHelper.GetSection<LabourConfigurationSection>();

            Assert.Equal("3", section.Version);
            Assert.True(section.Rulesets.ContainsName("Other"));
            Assert.False(section.Rulesets.ContainsName("Missing"));
            Assert.Equal(typeof(System.Text.StringBuilder), section.ActiveRuleset.RulesetType);
            // Std declares no analyser type, so LabourAnalyserType is null.
            Assert.Null(section.ActiveRuleset.LabourAnalyserType);
            var group = Assert.Single(section.ActiveRuleset.RuleGroups.Cast<Brinofen.Configuration.Rules.RuleGroupConfigurationElement>());
            Assert.Equal(typeof(Version), group.RuleGroupType);
            // With the section present, IsBaseConfigured returns true.
            Assert.True(ConfigurationHelper.IsBaseConfigured());
        }
    }
}
