/*
 * Contract for a consumer that exposes its DorlezaConsumerServer, message class, receive port and
 * description, and can be started and stopped.
 */
using Brinofen.DORLEZA.Consumer.DMC;

namespace Brinofen.DORLEZA.Consumer
{
    public interface IDorlezaConsumer
    {
        DorlezaConsumerServer ConsumerServer { get; }
        string Description { get; }
        DorlezaConsumerMessageClass MsgClass { get; }
        int MsgReceivePort { get; }
        void Start();
        bool Stop();
    }
}
