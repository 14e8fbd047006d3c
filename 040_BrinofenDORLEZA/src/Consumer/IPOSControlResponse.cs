using Brinofen.DORLEZA.Consumer.DMC;

namespace Brinofen.DORLEZA.Consumer
{
    /// <summary>
    /// Contract for a POS control response consumer. Besides Start, Stop and KeepAlive it exposes
    /// the wrapped DorlezaConsumerServer and separate events for success, failure, retry, next
    /// command and final outcome.
    /// </summary>
    public interface IPOSControlResponse
    {
        void Initialize(int dmcPort, int receivePort, DorlezaConsumerMessageClass consumerMsgClass);

        DorlezaConsumerServer ConsumerServer { get; }
        string Description { get; }
        void Dispose();
        event POSControlResponse.POSControlResponseEventHandler FailureEvent;
        event POSControlResponse.POSControlResultEventHandler FinalFailureEvent;
        event POSControlResponse.POSControlResultEventHandler FinalSuccessEvent;
        void KeepAlive();
        DorlezaConsumerMessageClass MsgClass { get; }
        int MsgReceivePort { get; }
        event POSControlResponse.POSControlResponseEventHandler NextCommandEvent;
        event POSControlResponse.POSControlResponseEventHandler RetryEvent;
        void Start();
        bool Stop();
        event POSControlResponse.POSControlResponseEventHandler SuccessEvent;

    }
}
