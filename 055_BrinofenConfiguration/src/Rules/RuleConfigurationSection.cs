using System.Configuration;

namespace Brinofen.Configuration.Rules
{
    /// <summary>
    /// Base of the rule sections: the rulesets a module can run and the name of the active one.
    /// &lt;xConfigurationSection activeRuleset="A" version="1"&gt;&lt;rulesets&gt;&lt;add name="A" type="..." labourAnalyserType="..."&gt;
    /// &lt;ruleGroups&gt;&lt;add name="G" type="..."/&gt;&lt;/ruleGroups&gt;&lt;/add&gt;&lt;/rulesets&gt;
    /// </summary>
    public class RuleConfigurationSection : ConfigurationSection
    {
        /// <summary>
        /// The zone type this section's rules apply to; each section sets it in InitializeDefault.
        /// </summary>
        public string AllowedZoneType { get; set; }

        [ConfigurationProperty("activeRuleset")]
        public string ActiveRulesetName
        {
            get { return (string)this["activeRuleset"]; }
        }

        [ConfigurationProperty("version")]
        public string Version
        {
            get { return (string)this["version"]; }
        }

        [ConfigurationProperty("rulesets")]
        public NamedConfigurationElementCollection<RulesetConfigurationElement> Rulesets
        {
            get { return (NamedConfigurationElementCollection<RulesetConfigurationElement>)this["rulesets"]; }
        }

        /// <summary>
        /// The ruleset named by ActiveRulesetName; null when none is named or defined.
        /// </summary>
        public RulesetConfigurationElement ActiveRuleset
        {
            get { return string.IsNullOrEmpty(ActiveRulesetName) ? null : Rulesets[ActiveRulesetName]; }
        }
    }
}
