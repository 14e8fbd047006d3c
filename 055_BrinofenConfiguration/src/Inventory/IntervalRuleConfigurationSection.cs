/*
 * A rule configuration section that keeps the base defaults except the allowed zone type, which it
 * sets to the interval zone type.
 */
using Brinofen.Configuration.Rules;

namespace Brinofen.Configuration.Inventory
{
    public class IntervalRuleConfigurationSection : RuleConfigurationSection
    {
        public const string IntervalRuleConfigurationSectionName = "intervalRuleConfigurationSection";

        /// <summary>
        /// Initializes default values.
        /// </summary>
        protected override void InitializeDefault()
        {
            base.InitializeDefault();
            // Must follow base.InitializeDefault, or a base assignment to the same property would
            // overwrite it.
            this.AllowedZoneType = "DLPS Intervals";
        }
    }
}
