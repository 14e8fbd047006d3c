/*
 * Configures rule sections for ordering zones by changing only the base rule section's default
 * allowed zone type.
 */
using Brinofen.Configuration.Rules;

namespace Brinofen.Configuration.Inventory
{
    public class InventoryConfigurationSection : RuleConfigurationSection
    {
        public const string InventoryConfigurationSectionName = "inventoryConfigurationSection";

        /// <summary>
        /// Initializes default values.
        /// </summary>
        protected override void InitializeDefault()
        {
            base.InitializeDefault();
            // The base defaults run first, so this assignment is the value left in place.
            this.AllowedZoneType = "Ordering";
        }
    }
}
