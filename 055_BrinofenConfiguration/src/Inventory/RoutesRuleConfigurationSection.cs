/*
 * A rule configuration section for route rules, identical to its base except that its default
 * allowed zone type is the routes zone.
 */
using Brinofen.Configuration.Rules;

namespace Brinofen.Configuration.Inventory
{
    public class RoutesRuleConfigurationSection : RuleConfigurationSection
    {
        public const string RoutesRuleConfigurationSectionName = "routesRuleConfigurationSection";

        /// <summary>
        /// Initializes default values.
        /// </summary>
        protected override void InitializeDefault()
        {
            base.InitializeDefault();
            // Runs after the base, so it overrides any zone type the base assigned.
            this.AllowedZoneType = "DLPS Routes";
        }
    }
}
