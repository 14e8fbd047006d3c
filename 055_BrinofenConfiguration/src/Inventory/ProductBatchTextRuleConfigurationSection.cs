/*
 * Keeps the base rule section defaults, apart from the allowed zone type, which becomes the batch
 * size text matrix zone.
 */
using Brinofen.Configuration.Rules;

namespace Brinofen.Configuration.Inventory
{
    public class ProductBatchTextRuleConfigurationSection : RuleConfigurationSection
    {
        public const string ProductBatchTextRuleConfigurationSectionName = "productBatchTextRuleConfigurationSection";

        /// <summary>
        /// Initializes default values.
        /// </summary>
        protected override void InitializeDefault()
        {
            base.InitializeDefault();
            // Set last so it is the effective default after base initialization.
            this.AllowedZoneType = "DLPS Batch Size Text Matrix";
        }
    }
}
