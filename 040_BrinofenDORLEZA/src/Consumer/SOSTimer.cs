/*
 * Receives speed-of-service timer messages from a DORLEZA consumer server and stores each timing
 * record as one sales header with seven detail rows. The constructor that takes ports builds the
 * server and subscribes to its result and error events, while Start, KeepAlive and Stop forward to
 * it and throw MxException if the parameterless constructor was used. Each result event runs
 * Process, which caches the entity id once it is positive, filters and deserialises the
 * SOS_POLL_MESSAGE, then hands every SOS_DATA entry to ProcessSosData. That method builds the
 * header, ProcessDetails fills the detail list, and SaveService persists both. The logger and both
 * service delegates are resolved lazily, and the delegates can be replaced.
 */
using System;
using System.Linq;
using Brinofen.DORLEZA.Consumer.DMC;
using Brinofen.Common.Logging;
using RENVATEC.Utilities;
using Brinofen.Services.LiveLink;
using System.Diagnostics;
using Brinofen.BusinessObjects.LiveLink;
using Brinofen.BusinessObjects.DORLEZA;
using Brinofen.Common;

namespace Brinofen.DORLEZA.Consumer {
    public class SOSTimer : IDorlezaConsumer, IDisposable {
        ILogger _logger;
        /// <summary>
        /// Resolved from IocContainer on first use and cached in _logger for later calls.
        /// </summary>
        ILogger MxLogger {
            get {
                if (_logger == null)
                    _logger = IocContainer.Resolve<ILogger>();
                return _logger;
            }
        }

        /// <summary>
        /// Written into the header's itemOrder: TakeOut (0) when the record carries a ticket,
        /// DriveThru (4) when it does not.
        /// </summary>
        private enum ServiceType {
            TakeOut = 0,
            DriveThru = 4
        }

        /// <summary>
        /// Names matched against SOS_DATA.EVENT; all four pass the validity check, but
        /// ProcessSosData stores only Car_Departure and Front_Counter.
        /// </summary>
        private enum SOSEventType {
            Car_Departure = 0,
            Delete_Auto_pullout = 1,
            Car_Pull_In = 2,
            Front_Counter = 3
        }

        /// <summary>
        /// Receives the header and its detail list; ProcessSosData ignores the returned bool.
        /// </summary>
        public delegate bool SaveServiceDelegate(Sales header, SalesList detail);
        SaveServiceDelegate _saveService;
        /// <summary>
        /// Defaults to SalesMainService.InsertSalesCompris on first read; assigning null makes the
        /// next read restore that default.
        /// </summary>
        public SaveServiceDelegate SaveService {
            get {
                if (_saveService == null)
                    _saveService = SalesMainService.InsertSalesCompris;
                return _saveService;
            }
            set { _saveService = value; }
        }

        public delegate int GetEntityIdDelegate();
        GetEntityIdDelegate _getEntityId;
        /// <summary>
        /// Defaults to StoreInfoService.GetEntityId on first read; replaceable in the same way as
        /// SaveService.
        /// </summary>
        public GetEntityIdDelegate GetEntityId {
            get {
                if (_getEntityId == null)
                    _getEntityId = StoreInfoService.GetEntityId;
                return _getEntityId;
            }
            set { _getEntityId = value; }
        }

        const int _defaultReceivePort = 6000;
        /// <summary>
        /// Searched for as a plain substring of the raw message text before any deserialisation is
        /// attempted.
        /// </summary>
        const string _sosPollMessageXMLElement = "SOS_POLL_MESSAGE";
        /// <summary>
        /// Zero until the first lookup succeeds; Process repeats the lookup on every event while it
        /// is zero or negative.
        /// </summary>
        int _entityID;
        int _receivePort;
        /// <summary>
        /// Kept as-is by the parameterless constructor, which also leaves _consumer null.
        /// </summary>
        DorlezaConsumerMessageClass _msgClass = DorlezaConsumerMessageClass.QSRSOS;
        DorlezaConsumerServer _consumer;
        /// <summary>
        /// The constructor appends the message class, so QSRSOS gives "MX QSRSOS".
        /// </summary>
        string _description = "MX";

        /// <summary>
        /// Stamped on every header and copied into each of its detail rows.
        /// </summary>
        const int _transactionVersion = -10;

        public DorlezaConsumerServer ConsumerServer { get { return _consumer; } }
        public string Description { get { return _description; } }
        public DorlezaConsumerMessageClass MsgClass { get { return _msgClass; } }
        public int MsgReceivePort { get { return _receivePort; } }

        /// <summary>
        /// With _consumer left null, Start, KeepAlive and Stop throw, but Process and
        /// ProcessSosData can still be called directly.
        /// </summary>
        public SOSTimer() {
        }

        /// <summary>
        /// dmcPort is given to the server here, while receivePort is stored and only passed on at
        /// Start.
        /// </summary>
        public SOSTimer(int dmcPort, int receivePort, DorlezaConsumerMessageClass consumerMsgClass) {
            _receivePort = receivePort;
            _msgClass = consumerMsgClass;

            _consumer = new DorlezaConsumerServer(dmcPort);
            _description = string.Format("{0} {1}", _description, consumerMsgClass.ToString());
            _consumer.ResultEvent += Consumer_ResultEvent;
            _consumer.ErrorEvent += Consumer_ErrorEvent;
        }

        public void Dispose() {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// The disposing flag is not consulted; the finalizer and Dispose() both stop the server,
        /// detach both handlers and dispose it.
        /// </summary>
        protected virtual void Dispose(bool disposing) {
            if (_consumer != null) {
                _consumer.Stop();
                _consumer.ResultEvent -= Consumer_ResultEvent;
                _consumer.ErrorEvent -= Consumer_ErrorEvent;
                _consumer.Dispose();
            }
        }

        ~SOSTimer() {
            Dispose(false);
        }

        /// <summary>
        /// Passes message class, description and receive port to the server, then logs once Start
        /// has returned.
        /// </summary>
        public void Start() {
            if (_consumer == null)
                throw new MxException(string.Format("Start Error: DORLEZA Consumer not initialised for:[{0}]. MsgClass:[{1}]", _description, _msgClass));

            _consumer.Start(_msgClass, _description, _receivePort);
            MxLogger.LogInformation(LogCategory.Application, "Starting consumer ({0}).", _description);
        }

        public void KeepAlive() {
            if (_consumer == null)
                throw new MxException(string.Format("KeepAlive Error: DORLEZA Consumer not initialised for:[{0}]. MsgClass:[{1}]", _description, _msgClass));

            _consumer.KeepAlive();
        }

        /// <summary>
        /// Logs first, then returns whatever the server's Stop reports.
        /// </summary>
        public bool Stop() {
            if (_consumer == null)
                throw new MxException(string.Format("Stop Error: DORLEZA Consumer not initialised for:[{0}]. MsgClass:[{1}]", _description, _msgClass));

            MxLogger.LogInformation(LogCategory.Application, "Stopping consumer ({0}).", _description);
            return _consumer.Stop();
        }

        void Consumer_ResultEvent(object sender, DorlezaConsumerResultEventArgs resultArgs) {
            Process(sender, resultArgs);
        }

        /// <summary>
        /// Failures are handled by stage: an entity-id failure is logged and the event dropped, a
        /// deserialisation exception is logged and rethrown to whatever raised the event, and an
        /// error in one SOS_DATA entry is logged without stopping the rest.
        /// </summary>
        internal void Process(object sender, DorlezaConsumerResultEventArgs resultArgs) {
            MxLogger.LogInformation(LogCategory.Application, "SOSTimer Consumer ({0}) result event received", _description);

            // Get EntityID
            try {
                if (_entityID <= 0)
                    _entityID = GetEntityId();
            } catch (Exception ex) {
                MxLogger.LogError(LogCategory.Application, "SOSTimer ({0}) exception attempting to get EntityID. Exception: {1}", _description, ex.ToString());
                return;
            }

            // Deserialise message
            SOS_POLL_MESSAGE msg;
            try {
                // Because this is a substring test, any message text containing the element name
                // anywhere moves on to deserialisation.
                if (!resultArgs.ExtractedMessageData.Contains(_sosPollMessageXMLElement)) {
                    MxLogger.LogInformation(LogCategory.Application, "SOSTimer Consumer ({0}) result is not a timer message ({1}). Ignoring message", _description, _sosPollMessageXMLElement);
                    return;
                }

                MxLogger.LogInformation(LogCategory.Application, "SOSTimer Consumer ({0}) result event received. Data: {1}", _description, resultArgs.ExtractedMessageData);

                // A null result is logged and the message dropped without raising an exception.
                msg = POSControl.DeserializeData<SOS_POLL_MESSAGE>(resultArgs.ExtractedMessageData);

                if (msg == null) {
                    MxLogger.LogError(LogCategory.Application, "SOSTimer ({0}) failed to parse timer data.", _description);
                    return;
                }
            } catch (Exception ex) {
                MxLogger.LogError(LogCategory.Application, "SOSTimer ({0}) exception parsing timer data. Exception: {1}", _description, ex.ToString());
                // Rethrown with its stack intact so the event raiser sees the parsing failure.
                throw;
            }

            // Process DataSets
            if (msg.SOS_DATACollection.Count == 0) {
                MxLogger.LogWarning(LogCategory.Application, "SOSTimer ({0}) has no SOSData elements in Speed of Service Message.", _description);
            } else {
                // Each entry has its own try, so a bad record is logged and the loop moves on to
                // the next one.
                foreach (SOS_DATA sosData in msg.SOS_DATACollection) {
                    try {
                        ProcessSosData(sosData);
                    } catch (Exception ex) {
                        MxLogger.LogError(LogCategory.Application, "SOSTimer ({0}) exception parsing SOS_Data. Exception: {1}", _description, ex.ToString());
                    }
                }
            }
        }

        /// <summary>
        /// A ticket selects take-out: TICKET, itemOrder 0 and DESTINATION as service point. Without
        /// one, drive-thru is used: ticket -1, itemOrder 4 and LANE. Ticket 57 to destination 2
        /// thus becomes ticket 57 at point 2, while lane 1 becomes ticket -1 at point 1.
        /// </summary>
        internal void ProcessSosData(SOS_DATA sosData) {
            SalesList salesMainList = new SalesList();

            int ticketNumber, itemOrder, servicePoint;
            if (sosData.__TICKETSpecified) {
                ticketNumber = sosData.TICKET;
                itemOrder = (int) ServiceType.TakeOut;
                servicePoint = sosData.DESTINATION;
            } else {
                ticketNumber = -1;
                itemOrder = (int) ServiceType.DriveThru;
                servicePoint = sosData.LANE;
            }

            // Insert header record
            if (!Enum.IsDefined(typeof(SOSEventType), sosData.EVENT)) {
                MxLogger.LogError(LogCategory.Application, "SOSTimer - SOS_DATA.EVENT ({0}) is invalid unknown", sosData.EVENT);
                return;
            }

            // IsDefined with a string matches member names exactly, case included, so EVENT must
            // read like "Car_Departure"; a numeric string such as "0" is rejected there before
            // this case-insensitive parse runs.
            SOSEventType eventType = (SOSEventType) Enum.Parse(typeof(SOSEventType), sosData.EVENT, true);
            // Delete_Auto_pullout and Car_Pull_In pass the name check but are logged and skipped
            // here.
            if (eventType != SOSEventType.Car_Departure && eventType != SOSEventType.Front_Counter) {
                MxLogger.LogError(LogCategory.Application, "SOSTimer - SOS_DATA.EVENT ({0}) is unknown or invalid", sosData.EVENT);
                return;
            }

            // PollDate is the event time in yyyy-MM-dd HH:mm:ss form, so 2:05:09 PM is written as
            // 14:05:09. The EVENT name, itemOrder and the local time of processing are also
            // recorded on the header.
            Sales headerRecord = new Sales(0L, "H", ticketNumber, string.Empty, _entityID, servicePoint,
                                           sosData.DATETIME1.ToString("yyyy-MM-dd HH:mm:ss"), 0d, 0.00m, 0, string.Empty, string.Empty,
                                           0, 0, sosData.EVENT, 0, itemOrder, 0, 0.00m, string.Empty, DateTime.Now,
                                           string.Empty, ticketNumber, _transactionVersion);

            // The detail rows copy fields from the finished header, so the header must be built
            // first; the list is empty until this call fills it.
            ProcessDetails(sosData, headerRecord, salesMainList);

            SaveService(headerRecord, salesMainList);
        }

        /// <summary>
        /// Appends seven "S" rows in fixed order: ORDER1, QORDER1, WINDOW1, QWINDOW1, WINDOW2,
        /// GREET, AUX. Each copies transaction, register, poll date, clerk, customer, date added,
        /// POS transaction and version from the header. Each also uses quantity 1, puts its timer
        /// value where the header has 0.00m, and repeats its label as the item and later text
        /// field.
        /// </summary>
        internal void ProcessDetails(SOS_DATA sosData, Sales headerRecord, SalesList salesMainList) {
            salesMainList.Add(new Sales(0L, "S", headerRecord.TransactionID, "ORDER1", _entityID, headerRecord.RegisterID, headerRecord.PollDate, 1d, sosData.ORDER1, headerRecord.ClerkID, headerRecord.ClerkName, headerRecord.CustomerID,
                                        0, 0, string.Empty, 0, 0, 0, 0.00m, string.Empty, headerRecord.DateAdded, "ORDER1", headerRecord.POSTransactionID, headerRecord.TransactionVersion));

            salesMainList.Add(new Sales(0L, "S", headerRecord.TransactionID, "QORDER1", _entityID, headerRecord.RegisterID, headerRecord.PollDate, 1d, sosData.QORDER1, headerRecord.ClerkID, headerRecord.ClerkName, headerRecord.CustomerID,
                                        0, 0, string.Empty, 0, 0, 0, 0.00m, string.Empty, headerRecord.DateAdded, "QORDER1", headerRecord.POSTransactionID, headerRecord.TransactionVersion));

            salesMainList.Add(new Sales(0L, "S", headerRecord.TransactionID, "WINDOW1", _entityID, headerRecord.RegisterID, headerRecord.PollDate, 1d, sosData.WINDOW1, headerRecord.ClerkID, headerRecord.ClerkName, headerRecord.CustomerID,
                                        0, 0, string.Empty, 0, 0, 0, 0.00m, string.Empty, headerRecord.DateAdded, "WINDOW1", headerRecord.POSTransactionID, headerRecord.TransactionVersion));

            salesMainList.Add(new Sales(0L, "S", headerRecord.TransactionID, "QWINDOW1", _entityID, headerRecord.RegisterID, headerRecord.PollDate, 1d, sosData.QWINDOW1, headerRecord.ClerkID, headerRecord.ClerkName, headerRecord.CustomerID,
                                        0, 0, string.Empty, 0, 0, 0, 0.00m, string.Empty, headerRecord.DateAdded, "QWINDOW1", headerRecord.POSTransactionID, headerRecord.TransactionVersion));

            salesMainList.Add(new Sales(0L, "S", headerRecord.TransactionID, "WINDOW2", _entityID, headerRecord.RegisterID, headerRecord.PollDate, 1d, sosData.WINDOW2, headerRecord.ClerkID, headerRecord.ClerkName, headerRecord.CustomerID,
                                        0, 0, string.Empty, 0, 0, 0, 0.00m, string.Empty, headerRecord.DateAdded, "WINDOW2", headerRecord.POSTransactionID, headerRecord.TransactionVersion));

            salesMainList.Add(new Sales(0L, "S", headerRecord.TransactionID, "GREET", _entityID, headerRecord.RegisterID, headerRecord.PollDate, 1d, sosData.GREET, headerRecord.ClerkID, headerRecord.ClerkName, headerRecord.CustomerID,
                                        0, 0, string.Empty, 0, 0, 0, 0.00m, string.Empty, headerRecord.DateAdded, "GREET", headerRecord.POSTransactionID, headerRecord.TransactionVersion));

            salesMainList.Add(new Sales(0L, "S", headerRecord.TransactionID, "AUX", _entityID, headerRecord.RegisterID, headerRecord.PollDate, 1d, sosData.AUX, headerRecord.ClerkID, headerRecord.ClerkName, headerRecord.CustomerID,
                                        0, 0, string.Empty, 0, 0, 0, 0.00m, string.Empty, headerRecord.DateAdded, "AUX", headerRecord.POSTransactionID, headerRecord.TransactionVersion));
        }

        /// <summary>
        /// Errors from the server are only logged; no retry or restart happens here.
        /// </summary>
        void Consumer_ErrorEvent(object sender, DorlezaConsumerErrorEventArgs errorArgs) {
            MxLogger.LogError(LogCategory.Application, "SOSTimer Consumer ({0}) error event received. Error: {1}", _description, errorArgs.ErrorData);
        }
    }

}
