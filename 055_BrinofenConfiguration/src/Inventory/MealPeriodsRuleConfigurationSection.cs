/*
 * A rule configuration section for meal period rules that reuses the base defaults and narrows
 * only the allowed zone type.
 */
using Brinofen.Configuration.Rules;

namespace Brinofen.Configuration.Inventory
{
    public class MealPeriodsRuleConfigurationSection : RuleConfigurationSection
    {
        public const string MealPeriodsRuleConfigurationSectionName = "mealPeriodsRuleConfigurationSection";

        /// <summary>
        /// Initializes default values.
        /// </summary>
        protected override void InitializeDefault()
        {
            base.InitializeDefault();
            // Placed after the base call so the base initialization cannot reset it.
            this.AllowedZoneType = "DLPS Meal Periods";
        }
    }
}
