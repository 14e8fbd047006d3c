/*
 * A rule configuration section that inherits the base defaults and replaces just the allowed zone
 * type, which it sets to "DLPS Max In Chutes".
 */
using Brinofen.Configuration.Rules;

namespace Brinofen.Configuration.Inventory
{
    public class PreAssemblyValuesRuleConfigurationSection : RuleConfigurationSection
    {
        public const string PreAssemblyValuesRuleConfigurationSectionName = "preAssemblyValuesRuleConfigurationSection";

        /// <summary>
        /// Initializes default values.
        /// </summary>
        protected override void InitializeDefault()
        {
            base.InitializeDefault();
            // Order matters: the base call runs first, then this override of the zone type
            // default.
            this.AllowedZoneType = "DLPS Max In Chutes";
        }
    }
}
