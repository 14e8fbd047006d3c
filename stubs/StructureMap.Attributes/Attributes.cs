// Stand-in for the StructureMap 2.x attributes that StructureMap 4.x dropped: PluginFamily marks an
// interface as a family, Pluggable marks its default concrete type. Brinofen.Common.IocContainer
// reads them and registers the pair with the served StructureMap 4 container.
using System;

namespace StructureMap
{
    public enum InstanceScope
    {
        PerRequest,
        Singleton
    }

    [AttributeUsage(AttributeTargets.Interface | AttributeTargets.Class)]
    public class PluginFamilyAttribute : Attribute
    {
        public InstanceScope Scope { get; set; }
    }

    [AttributeUsage(AttributeTargets.Class)]
    public class PluggableAttribute : Attribute
    {
        public PluggableAttribute(string concreteKey)
        {
            ConcreteKey = concreteKey;
        }

        public string ConcreteKey { get; private set; }
    }
}
