/*
 * A rule configuration section for production item mapping zones, where only the allowed zone type
 * default differs from the base.
 */
using System.Configuration;
using Brinofen.Configuration.Rules;

namespace Brinofen.Configuration.Inventory
{
    public class ProductItemMappingRuleConfigurationSection : RuleConfigurationSection
    {
        public const string ProductItemMappingRuleConfigurationSectionName = "productItemMappingRuleConfigurationSection";

        /// <summary>
        /// Initializes default values.
        /// </summary>
        protected override void InitializeDefault()
        {
            base.InitializeDefault();
            // Assigned after base.InitializeDefault, so any base assignment to the same property
            // does not survive.
            this.AllowedZoneType = "DLPS Production Item Mappings";
        }
    }
}
