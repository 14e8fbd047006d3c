/*
 * Configuration lists whose entries are keyed by a required name attribute: each entry is created
 * as a T and indexed by that name.
 */
using System.Configuration;

namespace Brinofen.Configuration.Rules
{
    public class NamedConfigurationElement : ConfigurationElement
    {
        [ConfigurationProperty("name", IsRequired = true, IsKey = true)]
        public string Name
        {
            get { return (string)this["name"]; }
        }
    }

    /// <summary>
    /// An &lt;add name="..."/&gt; list keyed by name.
    /// </summary>
    public class NamedConfigurationElementCollection<T> : ConfigurationElementCollection where T : NamedConfigurationElement, new()
    {
        public T this[string name]
        {
            // Gives null for a name that is not in the list.
            get { return (T)BaseGet(name); }
        }

        public bool ContainsName(string name)
        {
            // BaseGet yields null for an unknown name, so a missing entry gives false rather than
            // an exception.
            return BaseGet(name) != null;
        }

        protected override ConfigurationElement CreateNewElement()
        {
            return new T();
        }

        protected override object GetElementKey(ConfigurationElement element)
        {
            return ((T)element).Name;
        }
    }
}
