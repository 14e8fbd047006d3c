/*
 * Adds no member to RuleConfigurationSection; only its distinct type sets it apart.
 */
using Brinofen.Configuration.Rules;

namespace Brinofen.Configuration.Loyalty
{
    public class LoyaltyConfigurationSection : RuleConfigurationSection
    {
    }
}
