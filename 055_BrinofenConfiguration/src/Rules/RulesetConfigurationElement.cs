/*
 * Describes one ruleset entry and its rule groups: each type attribute holds a type name that
 * TypeNameConverter turns into a Type when the section is read, and each ruleset nests its own
 * name-keyed list of rule groups.
 */
using System;
using System.ComponentModel;
using System.Configuration;

namespace Brinofen.Configuration.Rules
{
    public class RulesetConfigurationElement : NamedConfigurationElement
    {
        [ConfigurationProperty("type", IsRequired = true)]
        [TypeConverter(typeof(TypeNameConverter))]
        public Type RulesetType
        {
            get { return (Type)this["type"]; }
        }

        [ConfigurationProperty("labourAnalyserType")]
        [TypeConverter(typeof(TypeNameConverter))]
        public Type LabourAnalyserType
        {
            // Optional, unlike the ruleset type; null when the attribute is absent.
            get { return (Type)this["labourAnalyserType"]; }
        }

        [ConfigurationProperty("ruleGroups")]
        public NamedConfigurationElementCollection<RuleGroupConfigurationElement> RuleGroups
        {
            get { return (NamedConfigurationElementCollection<RuleGroupConfigurationElement>)this["ruleGroups"]; }
        }
    }

    /// <summary>
    /// Same name-keyed shape as a ruleset entry, holding only the group's type.
    /// </summary>
    public class RuleGroupConfigurationElement : NamedConfigurationElement
    {
        [ConfigurationProperty("type", IsRequired = true)]
        [TypeConverter(typeof(TypeNameConverter))]
        public Type RuleGroupType
        {
            get { return (Type)this["type"]; }
        }
    }
}
