/*
 * Reuses the rule section base for labour rules and changes only the default allowed zone type.
 */
using Brinofen.Configuration.Rules;

namespace Brinofen.Configuration.Labour
{
    public class LabourConfigurationSection : RuleConfigurationSection
    {
        public const string LabourConfigurationSectionName = "labourConfigurationSection";

        /// <summary>
        /// Initializes default values.
        /// </summary>
        protected override void InitializeDefault()
        {
            base.InitializeDefault();
            // Base initialization comes first, then this value replaces any zone type it assigned.
            this.AllowedZoneType = "Labour";
        }
    }
}
