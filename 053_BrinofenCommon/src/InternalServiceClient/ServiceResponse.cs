using System.Runtime.Serialization;

namespace Brinofen.Common.InternalServiceClient
{
    /// <summary>
    /// The reply of the internal service operations (Ping, ClearCache); callers read no member of it.
    /// </summary>
    [DataContract(Namespace = "http://www.obletia.com/common")]
    public class ServiceResponse
    {
    }
}
