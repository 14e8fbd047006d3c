/*
 * Contract for pinging the internal service and clearing its cache.
 */
namespace Brinofen.Common.InternalServiceClient
{
    public interface IInternalServiceWrapper
    {
        bool PingServer();
        ServiceResponse ClearCache();
    }
}
