/*
 * A rule configuration section that changes only one default of its base: the allowed zone type,
 * here "Export Rules".
 */
using Brinofen.Configuration.Rules;

namespace Brinofen.Configuration.Export
{
    public class ExportConfigurationSection : RuleConfigurationSection
    {
        public const string ExportConfigurationSectionName = "exportConfigurationSection";

        /// <summary>
        /// Initializes default values.
        /// </summary>
        protected override void InitializeDefault()
        {
            base.InitializeDefault();
            // Assigned after the base call, so this value replaces any zone type the base set.
            this.AllowedZoneType = "Export Rules";
        }
    }
}
