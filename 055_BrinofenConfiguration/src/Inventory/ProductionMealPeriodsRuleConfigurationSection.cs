/*
 * A rule configuration section whose one change to the base defaults is the production meal
 * periods zone type, distinct from the plain meal periods section.
 */
using Brinofen.Configuration.Rules;

namespace Brinofen.Configuration.Inventory
{
    public class ProductionMealPeriodsRuleConfigurationSection : RuleConfigurationSection
    {
        public const string ProductionMealPeriodsRuleConfigurationSectionName = "productionMealPeriodsRuleConfigurationSection";

        /// <summary>
        /// Initializes default values.
        /// </summary>
        protected override void InitializeDefault()
        {
            base.InitializeDefault();
            // Set after the base defaults so this zone type takes precedence.
            this.AllowedZoneType = "DLPS Production Meal Periods";
        }
    }
}
