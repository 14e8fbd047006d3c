using System;
using System.Linq;
using StructureMap;
using StructureMap.Pipeline;

namespace Brinofen.Common
{
    /// <summary>
    /// The process-wide StructureMap container. Resolve gives null (default) for a type that nothing
    /// registered. Classes of this assembly marked [Pluggable] are registered at start for the
    /// [PluginFamily] interfaces they implement; a program's start adds its own types through
    /// Register or Configure.
    /// </summary>
    public static class IocContainer
    {
        private static readonly IContainer Container = new Container(RegisterPluggableTypes);

        public static T Resolve<T>()
        {
            return Container.TryGetInstance<T>();
        }

        public static void Register<TPlugin, TConcrete>() where TConcrete : TPlugin
        {
            Container.Configure(x => x.For<TPlugin>().Use<TConcrete>());
        }

        public static void Register<TPlugin>(TPlugin instance) where TPlugin : class
        {
            Container.Configure(x => x.For<TPlugin>().Use(instance));
        }

        public static void Configure(Action<ConfigurationExpression> configure)
        {
            Container.Configure(configure);
        }

        private static void RegisterPluggableTypes(ConfigurationExpression x)
        {
            var types = typeof(IocContainer).Assembly.GetTypes();
            foreach (var concrete in types.Where(t => t.IsDefined(typeof(PluggableAttribute), false)))
            {
                foreach (var family in concrete.GetInterfaces())
                {
                    var attribute = (PluginFamilyAttribute)Attribute.GetCustomAttribute(family, typeof(PluginFamilyAttribute));
                    if (attribute == null) continue;
                    var use = x.For(family).Use(concrete);
                    if (attribute.Scope == InstanceScope.Singleton) use.Singleton();
                }
            }
        }
    }
}
