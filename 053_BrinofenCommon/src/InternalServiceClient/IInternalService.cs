using System.CodeDom.Compiler;
using System.ServiceModel;
using System.ServiceModel.Description;

namespace Brinofen.Common.InternalServiceClient
{
    [GeneratedCode("System.ServiceModel", "4.0.0.0")]
    [ServiceContract(Namespace="http://www.obletia.com/common", ConfigurationName = "InternalServiceClient.IInternalService")]
    public interface IInternalService
    {
        [OperationContract(Action="http://www.obletia.com/common/IInternalService/Ping", ReplyAction="http://www.obletia.com/common/IInternalService/PingResponse")]
        ServiceResponse Ping();

        [OperationContract(Action="http://www.obletia.com/common/IInternalService/ClearCache", ReplyAction="http://www.obletia.com/common/IInternalService/ClearCacheResponse")]
        ServiceResponse ClearCache();
    }
}
