/*
 * Builds a POS control message from a stored command list and, through SendMessage, writes an
 * operator event as XML to a local file. Initialize looks up the command XML for the command type
 * and deserializes it into the message. When nothing usable is found, it records a failure
 * response and throws; otherwise it copies the business date, operator ID and operator name from
 * the optional parameters. SendMessage fills a fixed event template with the current clock and
 * those properties, then saves it under a name built from the message ID. Either Initialize or the
 * property setters must run before SendMessage for the operator fields to hold values.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using RENVATEC.Utilities;
using Brinofen.Services.LiveLink;
using Brinofen.Configuration;
using Brinofen.BusinessObjects.DORLEZA;
using System.Xml.Serialization;
using System.Xml;
using Brinofen.BusinessObjects.LiveLink;
using Unity;

namespace Brinofen.DORLEZA.Producer
{
    class DevPOSControlMessage : IPOSControlMessage
    {
        /// <summary>
        /// Initialize sets this value, which is used in failure responses and as the saved file's
        /// name.
        /// </summary>
        private int _messageID;
        private POSControl _message;
        /// <summary>
        /// This stays DateTime.MinValue until a BusinessDate is supplied, and SendMessage treats
        /// that value as unset.
        /// </summary>
        private DateTime _businessDate;
        private string _operatorName;
        private int _operatorID;
        /// <summary>
        /// This is fixed text returned by Description, and nothing in the class changes it.
        /// </summary>
        private string _description = "ObleTia Producer";

        /// <summary>
        /// Unity builds the object through this constructor, which leaves every field at its
        /// default until Initialize is called.
        /// </summary>
        [InjectionConstructor()]
        public DevPOSControlMessage()
        {
        }

        /// <summary>
        /// This behaves like the five-argument form with no parameters, so only the command is
        /// loaded and the operator fields keep their defaults.
        /// </summary>
        public DevPOSControlMessage(int dmcPort,
                                    MxCommandType type,
                                    MxCommandSource source,
                                    int messageID)
            : this(dmcPort, type, source, messageID, null)
        {
        }

        public DevPOSControlMessage(int dmcPort,
                                    MxCommandType type,
                                    MxCommandSource source,
                                    int messageID,
                                    MxParameterCollection parameterList)
        {
            Initialize(dmcPort,
                    type,
                    source,
                    messageID,
                    parameterList);
        }

        public void Initialize(int dmcPort,
                                    MxCommandType type,
                                    MxCommandSource source,
                                    int messageID,
                                    MxParameterCollection parameterList)
        {
            MxLogger.LogInformation(MxLogger.LogCategory.DORLEZA, @"Sending message of type:[{0}] to DORLEZA", type.ToString());

            _messageID = messageID;

            List<string> posCommandDataTypes = new List<string>();

            // This collects the class name of every POSCommandDataType value, and the list is
            // passed to the command lookup together with the type's name.
            foreach (POSCommandDataType commandDataType in Enum.GetValues(typeof(POSCommandDataType)))
            {
                posCommandDataTypes.Add(EnumUtils<POSCommandDataType>.GetClassName(commandDataType));
            }

            var posCommandXML = POSCommandService.GetCommand(type.ToString(), posCommandDataTypes);
            // Null or empty XML stops processing here. A failure response carrying the error text
            // is stored for this message ID before the exception is thrown, so the failure is
            // recorded even if the caller swallows the exception.
            if (string.IsNullOrEmpty(posCommandXML))
            {
                string errorMessage = String.Format(@"Failed to get command XML for type:[{0}]", type.ToString());
                SessionCommandResponse response = new SessionCommandResponse(null, _messageID, (byte)CommandStatus.Failure, null, (byte)CommandStatus.Failure, DateTime.Now);
                response.SetResponseXML(errorMessage);
                SessionCommandService.InsertResponse(response);

                throw new MxException(errorMessage);
            }

            _message = new POSControl();
            _message.MxData = new MxData();
            _message.MxData.MxType = type;
            _message.MxData.MxSource = source;
            _message.MxData.MxMessageID = messageID;
            _message.MxData.MxCommands = POSControl.DeserializeData<MxCommands>(posCommandXML);

            // A deserialized command list that is missing or empty takes the same
            // record-then-throw path as missing XML.
            if (_message.MxData.MxCommands.CommandCollection == null || _message.MxData.MxCommands.CommandCollection.Count <= 0)
            {
                string errorMessage = String.Format(@"Stored command list for type:[{0}] contains no commands", type.ToString());
                SessionCommandResponse response = new SessionCommandResponse(null, _messageID, (byte)CommandStatus.Failure, null, (byte)CommandStatus.Failure, DateTime.Now);
                response.SetResponseXML(errorMessage);
                SessionCommandService.InsertResponse(response);

                throw new MxException(errorMessage);
            }

            if (parameterList != null)
            {
                foreach (MxParameter parameter in parameterList)
                {
                    // Parameter names other than the three handled ones are ignored. When a name
                    // repeats, the last value wins.
                    switch (parameter.Name)
                    {
                        case MxParameterType.BusinessDate:
                            // The value must match LiveLinkPOSCommand.DateTimeFormat exactly. A
                            // mismatch throws FormatException and ends Initialize before Command
                            // is set.
                            this.BusinessDate = DateTime.ParseExact(parameter.Value2, LiveLinkPOSCommand.DateTimeFormat, null);
                            break;
                        case MxParameterType.OperatorID:
                            // Non-numeric or out-of-range text throws here, which also ends
                            // Initialize before Command is set.
                            this.OperatorID = Int32.Parse(parameter.Value2);
                            break;
                        case MxParameterType.OperatorName:
                            this.OperatorName = parameter.Value2;
                            break;
                        default:
                            break;
                    }
                }
            }

            // Only the first stored command becomes the message's Command; any others remain in
            // the collection.
            _message.Command = _message.MxData.MxCommands.CommandCollection[0];
        }

        public DateTime BusinessDate
        {
            get
            {
                return _businessDate;
            }
            set
            {
                _businessDate = value;
            }
        }

        public string OperatorName
        {
            get
            {
                return _operatorName;
            }
            set
            {
                _operatorName = value;
            }
        }

        public int OperatorID
        {
            get
            {
                return _operatorID;
            }
            set
            {
                _operatorID = value;
            }
        }
        
        public string OperatorSSN
        {
            set
            {
                throw new NotImplementedException();
            }
        }
        
        public string JobID
        {
            set
            {
                throw new NotImplementedException();
            }
        }
        
        public DateTime PunchTime
        {
            set
            {
                throw new NotImplementedException();
            }
        }
        
        public string Description
        {
            get
            {
                return _description;
            }
        }
        
        public void Dispose()
        {
            throw new NotImplementedException();
        }

        public DorlezaProducerMessageClass MsgClass
        {
            get
            {
                throw new NotImplementedException();
            }
        }

        //POC function to just save XML to file on PC
        public void SendMessage()
        {
            // Any failure, including a template node that is not found or a folder that cannot be
            // written, is caught, and only its message is logged.
            try
            {
               XmlDocument oDoc = new XmlDocument();
               oDoc.LoadXml("<event document-id=\"{A6428629-46CC-497C-8F28-31384B126331}\" source=\"pos\">\r\n                                  <store-id>3017014</store-id> \r\n                                  <date>20100609</date> \r\n                                  <time>2010-06-09T21:45:56.124-06:00</time> \r\n                                  <business-date>20100609</business-date> \r\n                                  <terminal-id>1</terminal-id> \r\n                                  <terminal-name>POS1</terminal-name> \r\n                                  <terminal-location-id>1</terminal-location-id> \r\n                                  <terminal-location-name>Location.1</terminal-location-name> \r\n                                  <drawer-number>1</drawer-number> \r\n                                  <category>operator</category> \r\n                                  <type-code>cashier-close</type-code> \r\n                                  <operator>\r\n                                  <operator-id></operator-id> \r\n                                  <operator-sys-id>22</operator-sys-id> \r\n                                  <operator-amws-id>None</operator-amws-id> \r\n                                  <operator-name>SAMPLE OPERATOR</operator-name> \r\n                                  <shift-id>1</shift-id> \r\n                                  </operator>\r\n                                  <parameter name=\"ce-index\">22</parameter> \r\n                                  <parameter name=\"id\">38250889</parameter> \r\n                                  <parameter name=\"name\">SAMPLE OPERATOR</parameter> \r\n                                  </event>");


               XmlNode xnBD = oDoc.SelectSingleNode("/event/date");
               // yyyyMMdd always gives eight digits, year first. Date comes from the local clock;
               // business-date comes from BusinessDate when it was set, else from the local clock.
               xnBD.InnerText = DateTime.Now.Date.ToString("yyyyMMdd");

               XmlNode xnBusTime = oDoc.SelectSingleNode("/event/time");
               // Written in the template's ISO date-time pattern with offset, independent of culture.
               xnBusTime.InnerText = DateTime.Now.ToString("yyyy-MM-dd'T'HH:mm:ss.fffzzz", System.Globalization.CultureInfo.InvariantCulture);

               XmlNode xnBusDate = oDoc.SelectSingleNode("/event/business-date");
               // The fallback compares against DateTime.MinValue, so a BusinessDate explicitly set
               // to that value also counts as unset. Any other value is written as its own day,
               // with the time of day dropped.
               xnBusDate.InnerText = (this.BusinessDate == DateTime.MinValue ? DateTime.Now.Date : this.BusinessDate.Date).ToString("yyyyMMdd");

               XmlNode xnOperatorID = oDoc.SelectSingleNode("/event/operator/operator-id");
               // An OperatorID that was never set is written as 0.
               xnOperatorID.InnerText = this.OperatorID.ToString();

               XmlNode xnOperatorName = oDoc.SelectSingleNode("/event/operator/operator-name");
               xnOperatorName.InnerText = this.OperatorName;

               // Item(2) is the third parameter element, the one named "name" in the template, so
               // the operator name appears both there and under operator.
               XmlNode xnParameterName = oDoc.SelectNodes("/event/parameter").Item(2);
               xnParameterName.InnerText = this.OperatorName;

               // The file is named after the message ID, so 42 gives 42.xml, and a second save for
               // the same ID replaces the earlier file.
               oDoc.Save(@"C:\DataStorage\COMPRIS\XML\" + _messageID.ToString() + ".xml");

            }
            catch (Exception Ex)
            {
                MxClientLogger.LogError(Ex.Message);
            }
        }
    }
}
