/*
 * Adds no members beyond a section name constant and only redirects the base default allowed zone
 * type to route mappings.
 */
using Brinofen.Configuration.Rules;

namespace Brinofen.Configuration.Inventory
{
    public class RouteMappingsRuleConfigurationSection : RuleConfigurationSection
    {
        public const string RouteMappingsRuleConfigurationSectionName = "routeMappingsRuleConfigurationSection";

        /// <summary>
        /// Initializes default values.
        /// </summary>
        protected override void InitializeDefault()
        {
            base.InitializeDefault();
            // Order matters: the base defaults come first, then this zone type is applied on top.
            this.AllowedZoneType = "DLPS Route Mappings";
        }
    }
}
