using Brinofen.Common;
using Brinofen.Data.LiveLink.Interfaces;

namespace Brinofen.Data.LiveLink
{
    /// <summary>
    /// Hands out repositories from the IoC container rather than constructing them itself.
    /// </summary>
    public class LiveLinkFactory : ILiveLinkFactory
    {
        /// <summary>
        /// Registers the repositories this assembly implements; the program calls it once at start,
        /// before any service resolves a repository.
        /// </summary>
        public static void RegisterRepositories()
        {
            IocContainer.Register<IPOSCommandRepository, POSCommandRepository>();
            IocContainer.Register<ISessionCommandRepository, SessionCommandRepository>();
            IocContainer.Register<ILiveLinkFactory, LiveLinkFactory>();
        }

        /// <summary>
        /// Resolves a new lookup on each call, so instance lifetime follows the container
        /// registration.
        /// </summary>
        public IPOSCommandRepository GetPOSCommandRepository()
        {
            return IocContainer.Resolve<IPOSCommandRepository>();
        }

        public ISessionCommandRepository GetSessionCommandRepository()
        {
            return IocContainer.Resolve<ISessionCommandRepository>();
        }
    }
}
