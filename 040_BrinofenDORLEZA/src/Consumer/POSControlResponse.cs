/*
 * Turns each POS Control response received by a DorlezaConsumerServer into the next step of a
 * multi-command sequence. Initialize builds the server on the DMC port and subscribes to its
 * result and error events. Start, KeepAlive and Stop forward to the server and throw MxException
 * until Initialize has run. For each result, the handler deserializes the POSControl XML, maps its
 * status text to success or failure, and records a SessionCommandResponse through
 * SessionCommandService. It then resends the same command, ends the sequence, or sends the next
 * command by MxExecutionOrder as a POSControlMessage on the DMC port. Subscribers follow progress
 * through per-step and final events, and some outcomes also open a message box.
 */
using System;

using Brinofen.BusinessObjects.DORLEZA;
using Brinofen.DORLEZA.Consumer.DMC;
using Brinofen.DORLEZA.Producer;

using RENVATEC.Utilities;

using Unity;
using Brinofen.Services.LiveLink;
using Brinofen.BusinessObjects.LiveLink;

namespace Brinofen.DORLEZA.Consumer
{
    /// <summary>
    /// Defines a consumer that reads the POS ControlResponse message
    /// </summary>
    public class POSControlResponse : IDorlezaConsumer, IDisposable, IPOSControlResponse
    {
        /// <summary>
        /// Default port for POS control responses
        /// </summary>
        private const int _defaultReceivePort = 6000;

        #region Member Declarations
        /// <summary>
        /// Port given to the consumer server and to every outgoing POSControlMessage, whether a
        /// retry or a next step.
        /// </summary>
        private Int32 _dmcPort;
        /// <summary>
        /// Passed to the server's Start and exposed as MsgReceivePort.
        /// </summary>
        private Int32 _receivePort;
        /// <summary>
        /// Null after the injection constructor until Initialize runs; Dispose skips all cleanup
        /// while it is null.
        /// </summary>
        private DorlezaConsumerServer _consumer;
        #endregion

        /// <summary>
        /// Per-step events carry a single Command, while final events carry the whole MxData.
        /// </summary>
        public delegate void POSControlResponseEventHandler(Object sender, POSControlCommandArgs args);
        public delegate void POSControlResultEventHandler(Object sender, POSControlResultArgs args);

        #region Constructors and destructors
        /// <param name="dmcPort">Defines the port on which the DMC message is written and read</param>
        /// <param name="receivePort">Defines the port on which to listen for responses from POS Control</param>
        public POSControlResponse(Int32 dmcPort, Int32 receivePort, DorlezaConsumerMessageClass consumerMsgClass)
        {
            Initialize(dmcPort, receivePort, consumerMsgClass);
        }

        /// <summary>
        /// Leaves the object uninitialised; Initialize must be called before Start, KeepAlive or
        /// Stop.
        /// </summary>
        [InjectionConstructor]
        public POSControlResponse()
        {
        }

        /// <summary>
        /// Field initializers have already run, so with the POSControlResponseMessage class the
        /// description becomes "MX (POSControlResponseMessage)".
        /// </summary>
        public void Initialize(Int32 dmcPort, Int32 receivePort, DorlezaConsumerMessageClass consumerMsgClass)
        {
            _dmcPort = dmcPort;
            _receivePort = receivePort;
            _msgClass = consumerMsgClass;

            _consumer = new DorlezaConsumerServer(dmcPort);
            _description = string.Format("{0} ({1})", _description, consumerMsgClass.ToString());

            _consumer.ResultEvent += new DorlezaConsumerResultEventHandler(Consumer_ResultEvent);
            _consumer.ErrorEvent += new DorlezaConsumerErrorEventHandler(Consumer_ErrorEvent);
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// Stops the server before detaching handlers and disposing it. Removing handlers with new
        /// delegate instances works because delegates compare equal by target and method.
        /// </summary>
        protected virtual void Dispose(bool disposing)
        {
            if (_consumer != null)
            {
                _consumer.Stop();

                _consumer.ResultEvent -= new DorlezaConsumerResultEventHandler(Consumer_ResultEvent);
                _consumer.ErrorEvent -= new DorlezaConsumerErrorEventHandler(Consumer_ErrorEvent);

                _consumer.Dispose();
            }
        }

        ~POSControlResponse()
        {
            Dispose(false);
        }
        #endregion

        #region Properties
        /// <summary>
        /// Defaults seen by the injection constructor; Initialize overwrites _msgClass and extends
        /// _description.
        /// </summary>
        private DorlezaConsumerMessageClass _msgClass = DorlezaConsumerMessageClass.POSControlResponseMessage;
        private string _description = "MX";
        #endregion

        public DorlezaConsumerServer ConsumerServer
        {
            get { return _consumer; }
        }

        public string Description
        {
            get { return _description; }
        }

        public DorlezaConsumerMessageClass MsgClass
        {
            get { return _msgClass; }
        }

        public int MsgReceivePort
        {
            get { return _receivePort; }
        }

        #region Events
        /// <summary>
        /// FailureEvent, and possibly RetryEvent, fire on a failed step, SuccessEvent on a good
        /// one, and NextCommandEvent just before the next command is sent.
        /// </summary>
        public event POSControlResponseEventHandler NextCommandEvent;
        public event POSControlResponseEventHandler RetryEvent;
        public event POSControlResponseEventHandler SuccessEvent;
        public event POSControlResponseEventHandler FailureEvent;

        /// <summary>
        /// Fired once when a sequence ends: success when no later command exists, failure when a
        /// halting command runs out of retries.
        /// </summary>
        public event POSControlResultEventHandler FinalSuccessEvent;
        public event POSControlResultEventHandler FinalFailureEvent;
        #endregion

        public void Start()
        {
            if (_consumer == null)
            {
                throw new MxException(String.Format("Start Error: DORLEZA Consumer not initialised for:[{0}]. MsgClass:[{1}]", _description, _msgClass));
            }
            _consumer.Start(_msgClass, _description, _receivePort);
        }

        public void KeepAlive()
        {
            if (_consumer == null)
            {
                throw new MxException(String.Format("KeepAlive Error: DORLEZA Consumer not initialised for:[{0}]. MsgClass:[{1}]", _description, _msgClass));
            }
            _consumer.KeepAlive();
        }

        public bool Stop()
        {
            if (_consumer == null)
            {
                throw new MxException(String.Format("Stop Error: DORLEZA Consumer not initialised for:[{0}]. MsgClass:[{1}]", _description, _msgClass));
            }
            return _consumer.Stop();
        }
        
        #region Event handlers and methods
        /// <summary>
        /// Runs for every result from the consumer server. Empty extracted text or a null
        /// deserialization stops processing without recording anything. Any exception is logged and
        /// not rethrown, and processing of that response stops there.
        /// </summary>
        private void Consumer_ResultEvent(object sender, DorlezaConsumerResultEventArgs resultArgs)
        {
            try
            {
                if (String.IsNullOrEmpty(resultArgs.ExtractedMessageData))
                {
                    MxLogger.LogError(MxLogger.LogCategory.DorlezaConsumer, "Invalid result returned from POSControlResponse. Empty response message.");
                    return;
                }
                // Parses the extracted text rather than MesssageData.
                POSControl posCommandResponse = POSControl.DeserializeData<POSControl>((String)resultArgs.ExtractedMessageData);
                if (posCommandResponse == null)
                {
                    return;
                }

                if (String.IsNullOrEmpty(posCommandResponse.Command.Parameters.Status))
                {
                    MxLogger.LogWarning(MxLogger.LogCategory.DorlezaConsumer, "Unknown response status:[{0}]", posCommandResponse.Command.Parameters.Status);
                    // An empty status becomes "unknown", which the switch below treats as a
                    // failure.
                    posCommandResponse.Command.Parameters.Status = "unknown";
                }
                else
                {
                    MxLogger.LogInformation(MxLogger.LogCategory.DorlezaConsumer, "Status of response:[{0}]", posCommandResponse.Command.Parameters.Status);
                }
                Boolean isCommandFailure = false;
                CommandStatus responseStatus = CommandStatus.Failure;
                // The engine sends the status as lower-case words; anything else is a failure.
                switch (posCommandResponse.Command.Parameters.Status)
                {
                    // Matching is case-sensitive, so "Processed" falls through and stays Failure.
                    case "processed": responseStatus = CommandStatus.Success; break;
                    case "processed_with_engine_message": responseStatus = CommandStatus.SuccessWithConditions; break;
                    case "processed_with_operator_message": responseStatus = CommandStatus.SuccessWithOperatorMessage; break;
                }
                // SuccessWithOperatorMessage counts as a failure, so it is retried or halts the
                // sequence like a plain failure; only Success and SuccessWithConditions go on as
                // successes.
                switch (responseStatus)
                {
                    case CommandStatus.Success:
                        isCommandFailure = false;
                        break;
                    case CommandStatus.SuccessWithConditions:
                        isCommandFailure = false;
                        break;
                    case CommandStatus.SuccessWithOperatorMessage:
                        isCommandFailure = true;
                        break;
                    case CommandStatus.Failure:
                        isCommandFailure = true;
                        break;
                    default:
                        isCommandFailure = true;
                        break;
                }

                CommandType mxCommandType = posCommandResponse.Command.Type;
                MxData mxData = posCommandResponse.MxData;

                // Command is a reference type, so the changes to MxRetry and MxStatus below stay
                // in the same MxData that is later passed to CreateMessage and to the final
                // events.
                CommandCollection commands = mxData.MxCommands.CommandCollection;
                Command responseCommand = null;

                // One record per incoming response; its Status is changed as the paths below run,
                // and it is inserted once or twice.
                SessionCommandResponse responseObj = new SessionCommandResponse();
                responseObj.ResponseDate = DateTime.Now;
                responseObj.SessionCommandID = mxData.MxMessageID;
                // Clearing these fields keeps them out of the stored XML, but the same Command
                // object later goes to FailureEvent and ShowMessage, which therefore see them as
                // null.
                posCommandResponse.Command.ImportCData = null;
                posCommandResponse.Command.Parameters.Screens = null;
                responseObj.Response = POSControl.FormatXML<Command>(posCommandResponse.Command, true);

                // Takes the first sequence command whose Type equals the returned type; when two
                // commands share a type, a response always matches the earlier one.
                foreach (Command command in commands)
                {
                    if (command.Type == mxCommandType)
                    {
                        responseCommand = command;
                        break;
                    }
                }
                if (responseCommand == null)
                {
                    // A returned Abort with no matching sequence entry is ignored, and nothing is
                    // recorded.
                    if (mxCommandType == CommandType.Abort)
                    {
                        return;
                    }
                    MxLogger.LogError(MxLogger.LogCategory.DorlezaConsumer, "Critical error! Failed to find current command in response. Returning failure for command");
                    
                    // Any other unmatched type is recorded as CompletedError; no event is raised
                    // and no command is sent.
                    responseObj.Status = (Byte)SessionCommandResponse.ResponseStatus.CompletedError;
                    SessionCommandService.InsertResponse(responseObj);
                    return;
                }

                POSControl nextPOSCommand = null;
                MxLogger.LogInformation(MxLogger.LogCategory.DorlezaConsumer, "Current command type:[{0}]", responseCommand.Type);

                if(isCommandFailure)
                {
                    MxLogger.LogInformation(MxLogger.LogCategory.DorlezaConsumer, "Command type:[{0}] failed. Check for retry", responseCommand.Type);
                    // FailureEvent carries the returned command, while RetryEvent below carries
                    // the sequence's own entry.
                    RaiseResponseEvent(FailureEvent, posCommandResponse.Command, mxData.MxSource, mxData.MxType);
                    // With MxRetryTotal 2, the first two failures raise MxRetry to 1 and then 2
                    // and resend. The third finds 2 < 2 false, so a step runs at most MxRetryTotal
                    // + 1 times.
                    if (responseCommand.MxRetry < responseCommand.MxRetryTotal)
                    {
                        responseCommand.MxRetry++;
                        responseCommand.MxStatus = (Int32)MxCommandStatus.Processing;
                        responseObj.Status = (Byte)SessionCommandResponse.ResponseStatus.Retry;
                        SessionCommandService.InsertResponse(responseObj);

                        RaiseResponseEvent(RetryEvent, responseCommand, mxData.MxSource, mxData.MxType);
                        MxLogger.LogInformation(MxLogger.LogCategory.DorlezaConsumer, "Sending retry attempt {0} of {1} for command type:[{2}]", responseCommand.MxRetry, responseCommand.MxRetryTotal, responseCommand.Type);
                        // Built from the sequence entry with its incremented MxRetry and the
                        // current MxData; after sending, processing waits for the next response.
                        nextPOSCommand = POSControl.CreateMessage(responseCommand, posCommandResponse.MxData);
                        POSControlMessage posRetryMsg = new POSControlMessage(_dmcPort, nextPOSCommand);
                        posRetryMsg.SendMessage();
                        MxLogger.LogInformation(MxLogger.LogCategory.DorlezaConsumer, "Sent retry attempt {0} to POSControl", responseCommand.MxRetry);
                        return;
                    }
                    else
                    {
                        // Once retries are exhausted, HaltOnStepFailure ends the sequence with
                        // CompletedError, FinalFailureEvent and a message box. Any other result
                        // action records ErrorContinue and falls through to the next-step search
                        // as if the step had succeeded.
                        if(responseCommand.MxResultAction == MxResultActionType.HaltOnStepFailure)
                        {
                            MxLogger.LogError(MxLogger.LogCategory.DorlezaConsumer, "Maximum retries reached ({0} of {1}) for command type:[{2}] failed. Returning failure for command", responseCommand.MxRetry, responseCommand.MxRetryTotal, responseCommand.Type);
                            responseObj.Status = (Byte)SessionCommandResponse.ResponseStatus.CompletedError;
                            SessionCommandService.InsertResponse(responseObj);    
                            responseCommand.MxStatus = (Int32)MxCommandStatus.Failed;
                        
                            RaiseResultEvent(FinalFailureEvent, posCommandResponse.MxData);
                            MxLogger.LogInformation(MxLogger.LogCategory.DorlezaConsumer, "Failure response sent");
                            // responseStatus is Failure or SuccessWithOperatorMessage here, so
                            // ShowMessage uses the Error box type.
                            ShowMessage(posCommandResponse.MxData.MxType, responseStatus, posCommandResponse.Command.Parameters);
                            return;
                        }
                        else
                        {
                            MxLogger.LogError(MxLogger.LogCategory.DorlezaConsumer, "Maximum retries reached ({0} of {1}) for command type:[{2}]. Command set to not halt execution on failure, continueing to next command...", responseCommand.MxRetry, responseCommand.MxRetryTotal, responseCommand.Type);
                            responseObj.Status = (Byte)SessionCommandResponse.ResponseStatus.ErrorContinue;
                            SessionCommandService.InsertResponse(responseObj);    
                        }
                    }
                }
                else
                {
                    MxLogger.LogInformation(MxLogger.LogCategory.DorlezaConsumer, "Current command step succeeded. Send success");
                    RaiseResponseEvent(SuccessEvent, responseCommand, mxData.MxSource, mxData.MxType);
                }

                MxLogger.LogInformation(MxLogger.LogCategory.DorlezaConsumer, "Looking for next command step");
                // Reached by successful steps and by exhausted non-halting failures, so both are
                // marked Processed.
                responseCommand.MxStatus = (Int32)MxCommandStatus.Processed;

                Command nextCommand = null;
                // Takes the first command in collection order with a greater MxExecutionOrder, not
                // the smallest greater one. With orders 1, 3, 2 and the current step at 1, step 3
                // is chosen.
                foreach (Command command in commands)
                {
                    if(command.MxExecutionOrder > responseCommand.MxExecutionOrder)
                    {
                        nextCommand = command;
                        break;
                    }
                }

                // After an exhausted non-halting failure on the last step, the same record is
                // inserted a second time, first as ErrorContinue and now as CompletedSuccess, and
                // FinalSuccessEvent still fires.
                if(nextCommand == null)
                {
                    MxLogger.LogInformation(MxLogger.LogCategory.DorlezaConsumer, "No more steps in command. Send final command success");
                    responseObj.Status = (Byte)SessionCommandResponse.ResponseStatus.CompletedSuccess;
                    SessionCommandService.InsertResponse(responseObj);    

                    RaiseResultEvent(FinalSuccessEvent, posCommandResponse.MxData);
                    MxLogger.LogInformation(MxLogger.LogCategory.DorlezaConsumer, "Final command success sent");
                    // Only a conditional success opens a message box here; a plain success ends
                    // without one.
                    if (responseStatus == CommandStatus.SuccessWithConditions)
                    {
                        ShowMessage(posCommandResponse.MxData.MxType, responseStatus, posCommandResponse.Command.Parameters);
                    }
                }
                else
                {
                    MxLogger.LogInformation(MxLogger.LogCategory.DorlezaConsumer, "Send success result for current step");
                    // The message is created before the record is inserted and the event is
                    // raised, so if building it throws, no Success record is written.
                    nextPOSCommand = POSControl.CreateMessage(nextCommand, posCommandResponse.MxData);
                    responseObj.Status = (Byte)SessionCommandResponse.ResponseStatus.Success;
                    SessionCommandService.InsertResponse(responseObj);    

                    RaiseResponseEvent(NextCommandEvent, nextCommand, mxData.MxSource, mxData.MxType);
                    MxLogger.LogInformation(MxLogger.LogCategory.DorlezaConsumer, "Next command is type:[{0}]. Sending command", nextCommand.Type);
                    POSControlMessage posMsg = new POSControlMessage(_dmcPort, nextPOSCommand);
                    posMsg.SendMessage();
                    MxLogger.LogInformation(MxLogger.LogCategory.DorlezaConsumer, "Next command sent to POSControl", nextCommand.Type);

                }
            }
            catch (Exception ex)
            {
                MxLogger.LogError(MxLogger.LogCategory.DorlezaConsumer, "Critical error! Exception occurred processing POSControl response. Exception: {0}", ex.ToString());
            }
        }

        /// <summary>
        /// Server errors are only logged; they neither advance nor fail the sequence.
        /// </summary>
        private void Consumer_ErrorEvent(object sender, DorlezaConsumerErrorEventArgs errorArgs)
        {
            MxLogger.LogError(MxLogger.LogCategory.DorlezaConsumer, "POSControl Consumer error event received. Error: {0}", errorArgs.ErrorData);
        }

        private DORLEZAMessageBoxView _messageBoxView;

        /// <summary>
        /// Command types not listed get an empty heading. The detail text and numeric code come
        /// from ParseErrorDetails. The box type is SuccessWithConditions only for that status, and
        /// Error for every other status.
        /// </summary>
        private void ShowMessage(MxCommandType type, CommandStatus status, Parameters commandParameters)
        {
            String messageHeading = String.Empty;
            switch (type)
            {
                case MxCommandType.DayOpen:
                    messageHeading = "Day Open";
                    break;
                case MxCommandType.VerifyDayClose:
                case MxCommandType.DayClose:
                    messageHeading = "Day Close";
                    break;
                case MxCommandType.CashierOpen:
                    messageHeading = "Cashier Open";
                    break;
                case MxCommandType.CashierClose:
                    messageHeading = "Cashier Close";
                    break;
                case MxCommandType.EmployeeUpdate:
                case MxCommandType.InitialEmployeeUpdate:
                    messageHeading = "Employee Update";
                    break;
            }

            String messageDetail = String.Empty;
            Int32 messageCode = 0;
            commandParameters.ParseErrorDetails(out messageDetail, out messageCode);
            _messageBoxView = DORLEZAMessageBoxView.GetInstance();
            _messageBoxView.Show(
                status == CommandStatus.SuccessWithConditions ? DORLEZAMessageBox.MessageBoxType.SuccessWithConditions : DORLEZAMessageBox.MessageBoxType.Error,
                messageHeading,
                messageDetail,
                messageCode);
        }

        /// <summary>
        /// Takes the event's delegate value as a parameter, so the subscriber list is fixed at call
        /// time. Each subscriber is called separately and its exception is logged.
        /// </summary>
        private void RaiseResponseEvent(POSControlResponseEventHandler responseEvent, Command posCommand, MxCommandSource source, MxCommandType type)
        {
            if (responseEvent == null)
            {
                return;
            }
            POSControlCommandArgs commandArgs = new POSControlCommandArgs(posCommand, source, type);

            foreach (POSControlResponseEventHandler listener in responseEvent.GetInvocationList())
            {
                try
                {
                    listener(this, commandArgs);
                }
                catch (Exception ex)
                {
                    MxLogger.LogError(MxLogger.LogCategory.DorlezaConsumer, "Exception occurred raising response event in POSControl consumer. Exception: {0}", ex.ToString());
                }
            }
        }

        /// <summary>
        /// Same pattern for the final events; source and type are read from the MxData being
        /// reported.
        /// </summary>
        private void RaiseResultEvent(POSControlResultEventHandler resultEvent, MxData mxData)
        {
            if (resultEvent == null)
            {
                return;
            }
            POSControlResultArgs resultArgs = new POSControlResultArgs(mxData, mxData.MxSource, mxData.MxType);

            foreach (POSControlResultEventHandler listener in resultEvent.GetInvocationList())
            {
                try
                {
                    listener(this, resultArgs);
                }
                catch (Exception ex)
                {
                    MxLogger.LogError(MxLogger.LogCategory.DorlezaConsumer, "Exception occurred raising result event in POSControl consumer. Exception: {0}", ex.ToString());
                }
            }
        }
        #endregion
    }

}
