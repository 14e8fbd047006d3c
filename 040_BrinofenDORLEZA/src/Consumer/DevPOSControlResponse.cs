/*
 * Implements IPOSControlResponse without doing any work. Construction, Initialize, Start and
 * KeepAlive complete silently, while the properties, Dispose and Stop throw NotSupportedException.
 * None of the declared events are raised here, so callers receive no success, failure, retry or
 * next-command notifications.
 */
using System;
using Brinofen.DORLEZA.Consumer.DMC;
using Brinofen.BusinessObjects.DORLEZA;
using Unity;

namespace Brinofen.DORLEZA.Consumer
{
    public class DevPOSControlResponse : IPOSControlResponse
    {
        #region Constructors

        /// <summary>
        /// Passes its arguments to Initialize, which ignores them, so this instance behaves exactly
        /// like one built with the parameterless constructor.
        /// </summary>
        public DevPOSControlResponse(int dmcPort, int receivePort, DorlezaConsumerMessageClass consumerMsgClass)
        {
            this.Initialize(dmcPort, receivePort, consumerMsgClass);
        }

        /// <summary>
        /// The Unity attribute makes the container pick this empty constructor when it resolves the
        /// type.
        /// </summary>
        [InjectionConstructor]
        public DevPOSControlResponse()
        {
        }

        public void Initialize(int dmcPort, int receivePort, DorlezaConsumerMessageClass consumerMsgClass)
        {
            //No init steps to perform
        }

        #endregion

        #region IPOSControlResponse Members

        public DorlezaConsumerServer ConsumerServer
        {
            // Reading ConsumerServer, Description, MsgClass or MsgReceivePort throws, so a caller
            // must not read any of them from this implementation.
            get { throw new NotSupportedException(); }
        }

        public string Description
        {
            get { throw new NotSupportedException(); }
        }

        /// <summary>
        /// Dispose throws instead of releasing anything, so a using block around an instance ends
        /// in NotSupportedException.
        /// </summary>
        public void Dispose()
        {
            throw new NotSupportedException();
        }

        /// <summary>
        /// The events exist only to satisfy the interface, and nothing in this class invokes them.
        /// </summary>
        public event POSControlResponse.POSControlResponseEventHandler FailureEvent;

        public event POSControlResponse.POSControlResultEventHandler FinalFailureEvent;

        public event POSControlResponse.POSControlResultEventHandler FinalSuccessEvent;

        /// <summary>
        /// KeepAlive and Start return at once, so they can be called any number of times and in any
        /// order.
        /// </summary>
        public void KeepAlive()
        {
        }

        public DorlezaConsumerMessageClass MsgClass
        {
            get { throw new NotSupportedException(); }
        }

        public int MsgReceivePort
        {
            get { throw new NotSupportedException(); }
        }

        public event POSControlResponse.POSControlResponseEventHandler NextCommandEvent;

        public event POSControlResponse.POSControlResponseEventHandler RetryEvent;

        public void Start()
        {
        }

        /// <summary>
        /// Stop throws rather than returning a result.
        /// </summary>
        public bool Stop()
        {
            throw new NotSupportedException();
        }

        public event POSControlResponse.POSControlResponseEventHandler SuccessEvent;

        #endregion
    }
}
