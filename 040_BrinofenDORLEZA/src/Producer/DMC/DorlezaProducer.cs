/*
 * Wraps one DMC COM producer object bound to a port and sends string messages through it under a
 * fixed message class ID. The constructor derives that ID from the enum value, creates the COM
 * object and binds it to the port before any send. Each send reads a delivery status back from
 * COM. On a failure status it logs the failure, enumerates the per-consumer errors and raises
 * ErrorEvent once for each. It throws only when the status is a delivery error.
 */
using System;
using System.Linq;
using DMCCOMINTERFACELib;
using RENVATEC.Utilities;
using Brinofen.BusinessObjects.DORLEZA;

namespace Brinofen.DORLEZA.Producer.DMC
{
    public class DorlezaProducer
    {
        #region Constants
        /// <summary>
        /// The single-argument SendMessage passes this value through unchanged as the COM
        /// expiration argument.
        /// </summary>
        private const Int32 _defaultExpiration = 0;
        #endregion

        #region Members

        /// <summary>
        /// The producer is created once in the constructor, and every send on this instance reuses
        /// it.
        /// </summary>
        private IDMCProducerObject _Producer = null;
        private DorlezaProducerMessageClass _MsgClass;
        private string _msgClassGUID;
        private string _Description;
        private int _dmcPort;

        #endregion

        #region Events

        public event DorlezaProducerErrorEventHandler ErrorEvent;

        #endregion

        #region Properties

        public string Description
        {
            get { return this._Description; }
        }

        public string MsgClassID
        {
            get { return this._msgClassGUID; }
        }

        public int DMCPort
        {
            get { return this._dmcPort; }
        }

        #endregion

        public DorlezaProducer(DorlezaProducerMessageClass msgClass, string description, int dmcPort)
        {
            this._MsgClass = msgClass;
            // The class ID sent with every message is the name that EnumUtils gives for the enum
            // value. The enum itself only appears in exception text.
            this._msgClassGUID = EnumUtils<DorlezaProducerMessageClass>.GetClassName(msgClass);
            this._Description = description;
            this._dmcPort = dmcPort;

            // Create is called with the port as a decimal string, so port 5000 is passed as
            // "5000".
            this._Producer = new DMCProducerObjectClass();

            //Initialise the port to send the messages to
            this._Producer.Create(this._dmcPort.ToString());
        }

        public void SendMessage(string data)
        {
            SendMessage(data, _defaultExpiration);
        }

        public void SendMessage(string data, Int32 expiration)
        {
            if (this._Producer == null)
            {
                throw new Exception(string.Format("DMC Producer not initialised for:[{0}]. Message Class:[{1}]",
                    this._Description, this._MsgClass));
            }

            // The COM call overwrites this through ref with the delivery status that is checked
            // below.
            int messageStatus = 0;

            this._Producer.SendMessage(
                ref messageStatus,                      //Message delivery status passed back
                this._msgClassGUID,                     //Message class ID. 
                data,                                   //Data to be sent to Dorleza
                string.Empty,                           //Return MessageID. This is ignored by IDMC_MESSAGE_SEND
                expiration);                            //Number of seconds to allow message to exist before it is abandoned    

            // Any status other than IDMC_MESSAGE_SEND is treated as a failure and logged, and its
            // consumer errors are enumerated. Only a delivery error goes on to throw below.
            if (messageStatus != (int)DMCMessageSendStatus.IDMC_MESSAGE_SEND)
            {
                MxLogger.LogError(MxLogger.LogCategory.DORLEZA, "Error occurred sending message to Dorleza from producer ({0})",
                    this._msgClassGUID);

                int errorType = 0;
                int consumerPort = 0;
                int errorCount = 0;

                // errorCount sets how many consumer errors are read. With a count of 2, indexes 0
                // and 1 are enumerated, and a count of 0 raises no events.
                this._Producer.GetProducerErrorCount(ref errorType, ref errorCount);

                for (consumerPort = 0; consumerPort < errorCount; consumerPort++)
                {
                    string errorMsgText = string.Empty;
                    // errorType is passed by ref and may be overwritten by each enumeration call.
                    this._Producer.EnumConsumerError(ref errorType, consumerPort, ref errorMsgText);
                    this.RaiseErrorEvent(errorMsgText);
                }
            }
            else
            {
                MxLogger.LogInformation(MxLogger.LogCategory.DORLEZA, "Successfully sent message to Dorleza from producer ({0})",
                    this._msgClassGUID);
            }

            // This check comes after the logging and event branch, so handlers have already seen
            // the consumer errors before this exception propagates.
            if (messageStatus == (int)DMCMessageSendStatus.IDMC_MESSAGE_DELIVERY_ERROR)
            {
                throw new Exception(
                    string.Format("Error sending message from producer:[{0}]", this._Description));
            }
        }

        private void RaiseErrorEvent(string errorMessage)
        {
            // Each subscriber is called in turn with a fresh args object. If a handler throws, the
            // remaining handlers are skipped and the exception leaves SendMessage.
            foreach (DorlezaProducerErrorEventHandler receiver in this.ErrorEvent.GetInvocationList())
            {
                receiver(this, new DorlezaProducerErrorEventArgs(this._msgClassGUID, this._Description, errorMessage));
            }
        }
    }
}
