/*
 * Adds no member to RuleConfigurationSection; only its distinct type sets it apart.
 */
using Brinofen.Configuration.Rules;

namespace Brinofen.Configuration.Cash
{
    public class CashConfigurationSection : RuleConfigurationSection
    {
    }
}
