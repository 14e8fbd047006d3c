using System;
using System.Collections.Generic;
using Brinofen.DORLEZA.Producer.DMC;
using Brinofen.DORLEZA.Producer;
using Brinofen.DORLEZA.Consumer;
using Brinofen.DORLEZA.Consumer.DMC;
using RENVATEC.Utilities;
using Unity;
using Brinofen.BusinessObjects.DORLEZA;
using DMCCOMINTERFACELib;
using Brinofen.BusinessObjects.LiveLink;
using Brinofen.Services.LiveLink;

namespace Brinofen.DORLEZA.Producer {
    /// <summary>
    /// Builds a POSControl message from a stored command template, or takes one already built, then
    /// picks the producer from the first command's MxProducerType. Each validation failure is
    /// written to the session response table before the MxException is thrown.
    /// </summary>
    public class POSControlMessage : IDorlezaProducer, IDisposable, IPOSControlMessage
    {
        #region Constructor

        [InjectionConstructor]
        public POSControlMessage()
        {
        }

        /// <summary>
        /// The order matters here. The template must be loaded and deserialized before any
        /// parameter is applied, because every parameter setter walks MxCommands.CommandCollection.
        /// </summary>
        public void Initialize(int dmcPort, Brinofen.BusinessObjects.DORLEZA.MxCommandType type, Brinofen.BusinessObjects.DORLEZA.MxCommandSource source, int messageID, MxParameterCollection parameterList)
        {
            MxLogger.LogInformation(MxLogger.LogCategory.DORLEZA, "Sending message of type:[{0}] to DORLEZA", type.ToString());

            this._dmcPort = dmcPort;
            this._messageID = messageID;

            //Create a list of DORLEZA Command data types in string format
            List<string> lDataTypes = new List<string>();
            // The class name of every POSCommandDataType value is passed to the command lookup.
            foreach (int intDataType in Enum.GetValues(typeof(POSCommandDataType)))
                lDataTypes.Add(EnumUtils<POSCommandDataType>.GetClassName((POSCommandDataType)intDataType));

            //Get the command XML from the database
            string commandXML = POSCommandService.GetCommand(type.ToString(), lDataTypes);
            // A null or empty template is recorded as a failed response against messageID, so the
            // session shows why nothing was sent.
            if(string.IsNullOrEmpty(commandXML))
            {
                string strMessage = string.Format("Failed to get command XML for type:[{0}]", type.ToString());

                //Enter the error into the response table for the message
                SessionCommandResponse response = new SessionCommandResponse(null, this._messageID,
                    (byte)MxCommandStatus.Failed, null, (byte)CommandStatus.Failure, DateTime.Now);
                response.SetResponseXML(strMessage);
                SessionCommandService.InsertResponse(response);

                throw new MxException(strMessage);
            }

            //Build the POS message
            this._Message = new POSControl();
            this._Message.MxData = new MxData();
            this._Message.MxData.MxType = type;
            this._Message.MxData.MxSource = source;
            this._Message.MxData.MxMessageID = messageID;
            //Deserialize the command XML
            this._Message.MxData.MxCommands = POSControl.DeserializeData<MxCommands>(commandXML);

            // This guard also protects the CommandCollection[0] read below, which would throw on
            // an empty list.
            if (this._Message.MxData.MxCommands.CommandCollection == null ||
                this._Message.MxData.MxCommands.CommandCollection.Count <= 0)
            {
                string strMessage = string.Format("Stored command list for type:[{0}] contains no commands", type.ToString());

                //Enter the error into the response table for the message
                SessionCommandResponse response = new SessionCommandResponse(null, this._messageID,
                    (byte)MxCommandStatus.Failed, null, (byte)CommandStatus.Failure, DateTime.Now);
                response.SetResponseXML(strMessage);
                SessionCommandService.InsertResponse(response);

                throw new MxException(strMessage);
            }

            //Only process parameter list if it has been passed in
            if(parameterList != null)
            {
                // Parameter names not in the switch are ignored. A repeated name overwrites the
                // earlier value, because each setter rewrites every matching command.
                foreach(MxParameter parameter in parameterList)
                {
                    switch (parameter.Name)
                    {
                        case MxParameterType.BusinessDate:
                            // Value2 must match LiveLinkPOSCommand.DateTimeFormat exactly.
                            // Otherwise ParseExact throws a FormatException, and no response row
                            // is written for it.
                            BusinessDate = DateTime.ParseExact(parameter.Value2, LiveLinkPOSCommand.DateTimeFormat, null);
                            break;
                        case MxParameterType.JobID:
                            JobID = parameter.Value2;
                            break;
                        case MxParameterType.PunchTime:
                            PunchTime = DateTime.ParseExact(parameter.Value2, LiveLinkPOSCommand.DateTimeFormat, null);
                            break;
                        case MxParameterType.OperatorID:
                            // A non-numeric value makes int.Parse throw, and no response row is
                            // written.
                            this.OperatorID = int.Parse(parameter.Value2);
                            break;
                        case MxParameterType.OperatorSSN:
                            this.OperatorSSN = parameter.Value2;
                            break;
                        case MxParameterType.OperatorName:
                            this.OperatorName = parameter.Value2;
                            break;
                    }
                }
            }

            //See if a single command has been passed in. If so, set the POSControl Command element. We need to do this
            //for backwards compatibility with other apps that look for a command on the POSControl object.
            //If there are multiple commands contained in this MxCommands definition, then set the first one in the collection
            this._Message.Command = this._Message.MxData.MxCommands.CommandCollection[0];

            // InitialiseProducer reads _Message.Command, so Command must be assigned before this
            // call.
            this.InitialiseProducer();
        }

        /// <summary>
        /// Convenience overload with no parameters; the template values are sent unchanged.
        /// </summary>
        public POSControlMessage(int dmcPort, Brinofen.BusinessObjects.DORLEZA.MxCommandType type, Brinofen.BusinessObjects.DORLEZA.MxCommandSource source, int messageID)
            : this(dmcPort, type, source, messageID, null) { }

        public POSControlMessage(int dmcPort, Brinofen.BusinessObjects.DORLEZA.MxCommandType type, Brinofen.BusinessObjects.DORLEZA.MxCommandSource source, int messageID, MxParameterCollection parameterList)
        {
            //Build the POS message
            this.Initialize(dmcPort, type, source, messageID, parameterList);
        }

        /// <summary>
        /// Skips the template lookup. message.MxData and message.Command must already be set,
        /// because both are read here and in InitialiseProducer.
        /// </summary>
        public POSControlMessage(int dmcPort, POSControl message)
        {
            this._Message = message;
            this._messageID = message.MxData.MxMessageID;
            this._dmcPort = dmcPort;

            this.InitialiseProducer();

        }

        /// <summary>
        /// Only the first command's MxProducerType chooses the producer, even when the template
        /// holds several commands.
        /// </summary>
        private void InitialiseProducer()
        {
            //Workout which producer is required based on the message details
            //First verify the MxProducerType element is specified, as it is required to get the producer type
            if (string.IsNullOrEmpty(this._Message.Command.MxProducerType))
            {
                string strMessage = 
                    string.Format("Command type:[{0}] is missing MxProducerType element. This is a required field", 
                        this._Message.Command.Type);

                //Enter the error into the response table for the message
                SessionCommandResponse response = new SessionCommandResponse(null, this._messageID,
                    (byte)MxCommandStatus.Failed, null, (byte)CommandStatus.Failure, DateTime.Now);
                response.SetResponseXML(strMessage);
                SessionCommandService.InsertResponse(response);

                throw new MxException(strMessage);
            }

            //Now validate that the type specified in the message element was valid
            if (!Enum.IsDefined(typeof(DorlezaProducerMessageClass), this._Message.Command.MxProducerType))
            {
                string strMessage = 
                    string.Format("Command type:[{0}] has an unhandled MxProducerType value:[{1}]", 
                        this._Message.Command.Type, this._Message.Command.MxProducerType);

                //Enter the error into the response table for the message
                SessionCommandResponse response = new SessionCommandResponse(null, this._messageID,
                    (byte)MxCommandStatus.Failed, null, (byte)CommandStatus.Failure, DateTime.Now);
                response.SetResponseXML(strMessage);
                SessionCommandService.InsertResponse(response);

                throw new MxException(strMessage);
            }

            //Convert the string into the enumerated type so it can be used later on
            this._MsgClass = (DorlezaProducerMessageClass)Enum.Parse(typeof(DorlezaProducerMessageClass), this._Message.Command.MxProducerType, true);

            //Create the DMC producer required for the message
            this._Producer = new DorlezaProducer(this._MsgClass, this._Description, this._dmcPort);
            //Add a handler to the error event of the producer class
            this._Producer.ErrorEvent += new DorlezaProducerErrorEventHandler(Producer_ErrorEvent);
        }

        #endregion

        #region IDisposable Members

        public void Dispose()
        {
            this.Dispose(true);
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// Only detaches the error handler, so the producer stops holding a reference to this
        /// instance. The COM producer is not released here.
        /// </summary>
        protected virtual void Dispose(bool disposing)
        {
            //Destroy existing DMC Producer instance if it exists
            if(this._Producer != null)
            {
                this._Producer.ErrorEvent -= Producer_ErrorEvent;
            }
        }

        ~POSControlMessage()
        {
            this.Dispose(false);
        }

        #endregion

        /// <summary>
        /// Called once for each consumer error that the producer enumerates after a failed send.
        /// </summary>
        void Producer_ErrorEvent(object source, DorlezaProducerErrorEventArgs errorArgs)
        {
            MxLogger.LogError(MxLogger.LogCategory.DORLEZA, "Error returned from DMC producer ({0}). Error result: {1}", 
                errorArgs.MsgClassID, errorArgs.ErrorData);
        }

        #region Constants
        /// <summary>
        /// In seconds. It is used when the command's MxExpiration is zero or negative.
        /// </summary>
        private const Int32 _defaultMessageExpiration = 30;
        #endregion

        #region Members

        private DorlezaProducer _Producer;
        private DorlezaProducerMessageClass _MsgClass = DorlezaProducerMessageClass.POSControlCommandMessage;
        private string _Description = "ObleTia Producer";
        private int _dmcPort;
        private POSControl _Message;
        private DateTime _requestTime;
        private int _messageID;

        #endregion

        #region Properties
        public string Description
        {
            get { return this._Description; }
        }

        public DorlezaProducerMessageClass MsgClass
        {
            get { return this._MsgClass; }
        }

        /// <summary>
        /// Only commands whose template already holds a non-empty BusinessDate are overwritten. The
        /// template decides which commands take the parameter.
        /// </summary>
        public DateTime BusinessDate
        {
            set
            {
                string strDate = POSControl.FormatDate(value);

                //Iterate the commands looking for the parameter
                foreach (Command command in this._Message.MxData.MxCommands.CommandCollection)
                {
                    //If the command has the business date parameter, update it
                    if(!string.IsNullOrEmpty(command.Parameters.BusinessDate))
                    {
                        command.Parameters.BusinessDate = strDate;
                    }
                }
            }
        }

        /// <summary>
        /// Commands without an operator element are skipped. The operator setters never create one.
        /// </summary>
        public string OperatorName
        {
            set
            {
                //Iterate the commands looking for the parameter
                foreach (Command command in this._Message.MxData.MxCommands.CommandCollection)
                {
                    //If the command has the operator parameter, update it
                    if (command.Parameters.__Operator != null)
                    {
                        command.Parameters.Operator.Name = value;
                    }
                }
            }
        }

        public int OperatorID
        {
            set
            {
                //Iterate the commands looking for the parameter
                foreach (Command command in this._Message.MxData.MxCommands.CommandCollection)
                {
                    //If the command has the operator parameter, update it
                    if (command.Parameters.__Operator != null)
                    {
                        command.Parameters.Operator.ID = value;
                    }
                }
            }
        }

        public string OperatorSSN
        {
            set
            {
                //Iterate the commands looking for the parameter
                foreach (Command command in this._Message.MxData.MxCommands.CommandCollection)
                {
                    //If the command has the operator parameter, update it
                    if (command.Parameters.__Operator != null)
                    {
                        command.Parameters.Operator.SSN = value;
                    }
                }
            }
        }

        /// <summary>
        /// As with BusinessDate, only commands whose template already holds a non-empty JobID get
        /// the new value.
        /// </summary>
        public string JobID
        {
            set
            {
                //Iterate the commands looking for the parameter
                foreach (Command command in this._Message.MxData.MxCommands.CommandCollection)
                {
                    //If the command has the job ID parameter, update it
                    if(!string.IsNullOrEmpty(command.Parameters.JobID))
                    {
                        command.Parameters.JobID = value;
                    }
                }
            }
        }

        public DateTime PunchTime
        {
            set
            {
                string strPunchTime = POSControl.FormatDateTime(value);

                //Iterate the commands looking for the parameter
                foreach (Command command in this._Message.MxData.MxCommands.CommandCollection)
                {
                    //If the command has the punch time parameter, update it
                    if(!string.IsNullOrEmpty(command.Parameters.PunchTime))
                    {
                        command.Parameters.PunchTime = strPunchTime;
                    }
                }
            }
        }
        #endregion

        #region Public Methods

        /// <summary>
        /// Both guards record a failed response only when messageID is positive, then throw. A
        /// success path writes the command's status row before sending, so the row exists even if
        /// the send throws.
        /// </summary>
        public void SendMessage()
        {
            SessionCommandResponse scr = null;

            if (this._Producer == null)
            {
                string strError =
                    string.Format("Producer not initialised for:[{0}]. Message Class:[{1}]", 
                        this._Description, this._MsgClass);

                // A zero or negative message ID has no session command to attach the error to.
                if(this._messageID > 0)
                {
                    //Enter the error into the response table for the message
                    scr = new SessionCommandResponse(null, this._messageID, (byte)MxCommandStatus.Failed, null,
                        (byte)CommandStatus.Failure, DateTime.Now);
                    scr.SetResponseXML(strError);
                    SessionCommandService.InsertResponse(scr);
                }

                throw new MxException(strError);
            }

            if (this._Message == null)
            {
                string strError = "Failed to send message. The POSControl message has not been initialised";

                if (this._messageID > 0)
                {
                    //Enter the error into the response table for the message
                    scr = new SessionCommandResponse(null, this._messageID, (byte)MxCommandStatus.Failed, null,
                        (byte)CommandStatus.Failure, DateTime.Now);
                    scr.SetResponseXML(strError);
                    SessionCommandService.InsertResponse(scr);
                }

                throw new MxException(strError);
            }

            //Record the message status against the response
            scr = new SessionCommandResponse();
            scr.ResponseDate = DateTime.Now;
            // For the constructor that takes an existing message, this ID comes from the message
            // itself.
            scr.SessionCommandID = this._Message.MxData.MxMessageID;
            scr.Status = (byte)this._Message.Command.MxStatus;
            scr.Response = POSControl.FormatXML<Command>(this._Message.Command, true);
            SessionCommandService.InsertResponse(scr);

            //Get the expiration interval if it has been defined
            //Use it for the message expiration. If it has not been defined, use the default
            Int32 intMsgExpirationTime = _defaultMessageExpiration;
            // For example, MxExpiration 0 gives 30 seconds, and 120 gives 120 seconds.
            if (this._Message.Command.MxExpiration > 0)
                intMsgExpirationTime = this._Message.Command.MxExpiration;

            // Date and Time are stamped at send time, so resending the same instance carries fresh
            // values.
            this._requestTime = DateTime.Now;
            this._Message.Date = POSControl.FormatDate(_requestTime);
            this._Message.Time = POSControl.FormatTime(_requestTime);

            //Serialize the POSControl object into the required format
            string strMessage =
                POSControl.FormatXML<POSControl>(this._Message, false);

            this._Producer.SendMessage(strMessage, intMsgExpirationTime);
        }

        #endregion

    }   
}
