/*
 * Wraps a DMC COM consumer object so a caller can register for one message class over a socket and
 * receive results as .NET events. The constructor creates the COM object for the server port.
 * Start resolves the class GUID, builds a DorlezaConsumer around the shared COM object and calls
 * Restart. Restart runs the consumer's listener on a background thread and registers it. Status
 * goes from Initialised to Starting, then to Running or Stopping, and becomes Stopped only when
 * the consumer raises its stopped event; KeepAlive then restarts it. Each outgoing event is raised
 * one subscriber at a time, and a subscriber's exception is logged instead of thrown.
 */
using DMCCOMINTERFACELib;
using RENVATEC.Utilities;
using System;
using System.Threading;

namespace Brinofen.DORLEZA.Consumer.DMC
{
    public class DorlezaConsumerServer : IDisposable
    {
        private IDMCConsumerObject _dmcConsumer;
        private string _msgClassGUID;
        private string _description;
        private int _msgReceivePort;
        private DorlezaConsumer _consumer;
        /// <summary>
        /// Each Restart replaces this with a new thread, and the previous reference is dropped.
        /// </summary>
        private Thread _consumerThread;
        private ConsumerServerStatus _serverStatus;
        /// <summary>
        /// Assigned to the COM object's EXEName right after Create.
        /// </summary>
        private const string _exeSource = "ObleTia";

        public event DorlezaConsumerResultEventHandler ResultEvent;
        public event DorlezaConsumerErrorEventHandler ErrorEvent;
        public event EventHandler ServerStartedEvent;
        public event EventHandler ServerStoppedEvent;

        #region ctor
        /// <param name="dmcServerPort">Application server's DMC port</param>
        public DorlezaConsumerServer(Int32 dmcServerPort)
        {
            //Create DMC Object and intialize
            _dmcConsumer = new DMCConsumerObjectClass();
            // The COM API takes the port as a string, so 7001 is passed as "7001".
            _dmcConsumer.Create(dmcServerPort.ToString());
            _dmcConsumer.EXEName = _exeSource; 

            //Check error(s)
            Int32 apiResult = 0, errCount = 0;
            // Errors are read as a count and then fetched one at a time by zero-based index; a
            // count of 2 reads indexes 0 and 1.
            _dmcConsumer.GetConsumerErrorCount(ref apiResult, ref errCount);
            if (errCount > 0)
            {  
                for (int idx = 0; idx < errCount; idx++)
                {  
                    string errMessage = string.Empty;
                    _dmcConsumer.EnumConsumerError(ref apiResult, idx, ref errMessage);
                    if (this.ErrorEvent != null)
                    {
                        this.ErrorEvent(this, new DorlezaConsumerErrorEventArgs(_msgClassGUID, _description, errMessage));
                    }
                }
            }
            // Status becomes Initialised whether or not errors were found, so Start can still be
            // called.
            _serverStatus = ConsumerServerStatus.Initialised;
        }
        #endregion
         
        #region IDisposable
        /// <summary>
        /// Implements IDisposable
        /// </summary>
        public void Dispose()
        {
            Dispose(true);
            // After an explicit dispose, this stops the finalizer from running the disposal steps
            // a second time.
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// Disposes all resources, including listeners and consumer
        /// </summary>
        protected virtual void Dispose(Boolean disposing)
        {
            //stop the server
            this.Stop(); 

            // Stop has already signalled the listener while _consumer still existed; the consumer
            // is disposed only after that.
            if (_dmcConsumer != null)
            {
                _dmcConsumer = null;
            }
            if (_consumer != null)
            {
                _consumer.Dispose();
                _consumer = null;
            }
            //unsubscribe all the subscribers
            if (this.ResultEvent != null)
            {
                // The loop walks a snapshot from GetInvocationList, so removing handlers inside it
                // is allowed. ServerStartedEvent and ServerStoppedEvent subscribers are not
                // removed here.
                foreach (DorlezaConsumerResultEventHandler eventHandler in this.ResultEvent.GetInvocationList())
                {
                    this.ResultEvent -= eventHandler;
                }
            }
            if (this.ErrorEvent != null)
            {
                foreach (DorlezaConsumerErrorEventHandler eventHandler in this.ErrorEvent.GetInvocationList())
                {
                    this.ErrorEvent -= eventHandler;
                }
            }
        }

        /// <summary>
        /// Finalizer
        /// </summary>
        ~DorlezaConsumerServer()
        {
            Dispose(false);
        }
        #endregion

        /// <summary>
        /// Public Start method: starts a server thread to listen to POS Server
        /// </summary>
        /// <exception cref="Exception">Any exception thrown by DorlezaConsumer constructor</exception>
        public void Start(DorlezaConsumerMessageClass msgClass, String description, Int32 msgReceivePort)
        {
            //grab all the params to be used internally
            _msgClassGUID = EnumUtils<DorlezaConsumerMessageClass>.GetClassName(msgClass);
            _description = description;
            _msgReceivePort = msgReceivePort;
            //Create new IDorlezaConsumer object
            _consumer = new DorlezaConsumer(_dmcConsumer, _msgClassGUID, _description, _msgReceivePort);
            // Both handlers are attached before Restart starts the listener thread, so an early
            // result or stop is still forwarded.
            _consumer.ResultEvent += new DorlezaConsumerResultEventHandler(Consumer_ResultEvent);
            _consumer.ServerStoppedEvent += new EventHandler(Consumer_ServerStoppedEvent);

            // Start does the one-time setup. Restart is the part KeepAlive repeats, and it reuses
            // this same consumer and its subscriptions.
            Restart(); // just start the consumer thread
        }

        private void Restart()
        {
            // Starting is set before the thread exists, so Stop can signal the listener during
            // startup.
            _serverStatus = ConsumerServerStatus.Starting;
            _consumerThread = new Thread(new ThreadStart(_consumer.StartListener));
            _consumerThread.IsBackground = true;
            _consumerThread.Name = _description;
            _consumerThread.Start();
            /*Register the consumer to start listening*/
            Int32 apiResult = 0;
            // Registers the consumer's class ID, description, IP and port with the DMC server; the
            // listener thread is already running when this call is made.
            _dmcConsumer.RegisterViaSocket(ref apiResult, _consumer.MsgClassID, _consumer.Description, _consumer.IP, _consumer.Port.ToString());
            // An apiResult of 0 is treated as failure: errors are reported, status goes to
            // Stopping and the listener is told to stop. Once the consumer raises its stopped
            // event, status becomes Stopped and the next KeepAlive tries again.
            if (apiResult == 0)
            {
                Int32 errCount = 0;

                _dmcConsumer.GetConsumerErrorCount(ref apiResult, ref errCount);
                if (errCount > 0)
                {
                    for (int idx = 0; idx < errCount; idx++)
                    {
                        string errMessage = string.Empty;
                        _dmcConsumer.EnumConsumerError(ref apiResult, idx, ref errMessage);
                        // Unlike in the constructor, errors here go through RaiseErrorEvent, which
                        // isolates a subscriber that throws.
                        this.RaiseErrorEvent(errMessage);
                    }
                }
                _serverStatus = ConsumerServerStatus.Stopping;
                _consumer.StopListener();
                return;
            }
            //if we've reached here then successfully started
            _serverStatus = ConsumerServerStatus.Running;
            RaiseServerStartedEvent();
        }

        /// <summary>
        /// Does nothing unless status is Stopped. In that case Restart runs on the caller's thread,
        /// including the socket registration.
        /// </summary>
        public void KeepAlive()
        {
            // Only Stopped restarts. Initialised has no consumer before Start, and states in
            // progress or running are left alone; NotInitialised and Unknown fall to the default
            // and are ignored.
            switch (_serverStatus)
            {
                case ConsumerServerStatus.Initialised:
                case ConsumerServerStatus.Starting:
                case ConsumerServerStatus.Running:
                case ConsumerServerStatus.Stopping:
                    break;
                case ConsumerServerStatus.Stopped:
                    Restart();
                    break;
                default:
                    break;
            }           
        }

        /// <summary>
        /// Public Stop method - Stops the internal consumer from receiving any results from server
        /// </summary>
        /// <exception cref="Exception">Any DMC Exceptions</exception>
        public Boolean Stop()
        {
            // _consumer is null before Start and after Dispose, so Stop returns false in both
            // cases.
            if (_consumer == null)
            {
                return false;
            }

            // Only Starting and Running signal the listener. Stop does not change status itself;
            // status becomes Stopped when the consumer raises its stopped event, and a call made
            // while Stopping or Stopped returns false.
            switch (_serverStatus)
            {
                case ConsumerServerStatus.Starting:
                case ConsumerServerStatus.Running:
                    _consumer.StopListener();
                    return true;
                default:
                    break;
            }
            return false;
        }

        private void RaiseErrorEvent(String errorMessage)
        {   
            if (this.ErrorEvent == null)
                return;
            // One args object is built and shared by all subscribers; it carries the class GUID
            // and description captured in Start.
            DorlezaConsumerErrorEventArgs args = new DorlezaConsumerErrorEventArgs(_msgClassGUID, _description, errorMessage);
            foreach (DorlezaConsumerErrorEventHandler eventHandler in this.ErrorEvent.GetInvocationList())
            {
                // Each subscriber runs in its own try block, so a handler that throws does not
                // stop the rest; only the exception message is logged.
                try
                {
                    eventHandler(this, args);
                }
                catch (Exception ex)
                {
                    MxClientLogger.LogError(ex.Message);
                }
            }
        }
        
        private void RaiseServerStartedEvent()
        {
            if (this.ServerStartedEvent == null)
                return;
            foreach (EventHandler eventHandler in this.ServerStartedEvent.GetInvocationList())
            {
                try
                {
                    eventHandler(this, EventArgs.Empty);
                }
                catch (Exception ex)
                {
                    MxClientLogger.LogError(ex.Message);
                }
            }
        }
        //wrapping DMC result event to make it our own event
        private void Consumer_ResultEvent(object sender, DorlezaConsumerResultEventArgs resultArgs)
        {
            if (this.ResultEvent == null)
                return;
            foreach (DorlezaConsumerResultEventHandler eventHandler in this.ResultEvent.GetInvocationList())
            {
                try
                {
                    eventHandler(this, resultArgs);
                }
                catch (Exception ex)
                {
                    MxClientLogger.LogError(ex.Message);
                }
            }
        }
        //wrapping dmc consumer stop event to make it our own event
        private void Consumer_ServerStoppedEvent(object sender, EventArgs e)
        {
            // Stopped is set before the subscriber check, so KeepAlive can restart even when
            // nobody listens to ServerStoppedEvent.
            _serverStatus = ConsumerServerStatus.Stopped;
            if (this.ServerStoppedEvent == null)
                return;
            foreach (EventHandler eventHandler in this.ServerStoppedEvent.GetInvocationList())
            {
                try
                {
                    eventHandler(this, e);
                }
                catch (Exception ex)
                {
                    MxClientLogger.LogError(ex.Message);
                }
            }
        }
    }
}
