/*
 * Despite the product values name, this section's default allowed zone type is the inventory item
 * mappings zone; every other default comes from the base.
 */
using System.Configuration;
using Brinofen.Configuration.Rules;

namespace Brinofen.Configuration.Inventory
{
    public class ProductValuesRuleConfigurationSection : RuleConfigurationSection
    {
        public const string ProductValuesRuleConfigurationSectionName = "productValuesRuleConfigurationSection";

        /// <summary>
        /// Initializes default values.
        /// </summary>
        protected override void InitializeDefault()
        {
            base.InitializeDefault();
            // Follows the base call, which must run first so the other base defaults are still
            // set.
            this.AllowedZoneType = "DLPS Inventory Item Mappings";
        }
    }
}
