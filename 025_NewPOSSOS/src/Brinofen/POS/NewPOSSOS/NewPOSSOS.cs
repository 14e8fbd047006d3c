/*
 * Reads a SOS XML file, groups its store totals by business date and order key, and writes SOS
 * rows for each order that already has sales records. ProcessXmlSpecific deserializes the file and
 * hands the result to ProcessSOS. ProcessSOS derives a transaction number and business day for
 * each group and calls AddOrderSOS. AddOrderSOS looks up the order's header and order-start rows,
 * builds an SOS header, a start row, and item and event rows for each entry, then inserts them in
 * one call. AddSOSEvent turns each elapsed-seconds value into an absolute time measured from the
 * order start.
 */
using Brinofen.BusinessObjects.LiveLink;
using Brinofen.POS.Common;
using Brinofen.POS.Common.Exceptions;
using Brinofen.POS.NewPOSSOS.BusinessObject;
using Brinofen.Services.LiveLink;
using RENVATEC.Utilities;
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.IO;
using System.Linq;
using System.Xml.Serialization;
using SalesRecordType = Brinofen.BusinessObjects.LiveLink.SalesRecordType;
using SalesServiceType = Brinofen.BusinessObjects.LiveLink.SosRecordSubTypeConst;
using SalesTenderType = Brinofen.BusinessObjects.LiveLink.HeaderRecordSubTypeConst;

namespace Brinofen.POS.NewPOSSOS
{
    /// <summary>
    /// Plugs the SOS import into XmlPosCommonBase: the overrides below feed it settings from
    /// NewPOSSOSConfiguration, and ProcessXmlSpecific handles one file, given its entity id and
    /// path.
    /// </summary>
    public class NewPOSSOS : XmlPosCommonBase
    {
        #region Properties
        public override string PosName => "NewPOSSOS";
        /// <summary>
        /// Each setting override calls the configuration getter on every access instead of storing
        /// its own copy.
        /// </summary>
        public override bool GatewayEnabled => NewPOSSOSConfiguration.NewPOSSOSGatewayEnabled;
        public override int PollInterval => NewPOSSOSConfiguration.NewPOSSOSPollInterval;
        public override int XmlNoOfFilesPerProcess => NewPOSSOSConfiguration.NewPOSSOSNumberOfFilePerProcess;
        public override string XmlFilePath => NewPOSSOSConfiguration.NewPOSSOSXMLFilePath;
        public override string XmlFileMask => NewPOSSOSConfiguration.NewPOSSOSXMLFileMask;
        public override int MillisecondsDelayProcessBetweenFiles => NewPOSSOSConfiguration.NewPOSSOSTransactionProcessDelay;
        public override bool CompressArchive => NewPOSSOSConfiguration.NewPOSSOSCompressArchive;
        protected override bool UseDatedFolder => NewPOSSOSConfiguration.NewPOSSOSUseDatedFolder;
        protected override int PreviousDaysToIncludeInProcess => NewPOSSOSConfiguration.NewPOSSOSPreviousDaysToIncludeInProcess;
        #endregion

        #region Response
        /// <summary>
        /// Returns the number of order groups that ProcessSOS got through without an exception, or
        /// 0 when deserialization yields null. A file that cannot be read or parsed is reported as
        /// XmlFileProcessException, which carries the file name and the original exception.
        /// </summary>
        public override int ProcessXmlSpecific(int entityId, string xmlFileName)
        {
            MxLogger.LogInformation(MxLogger.LogCategory.Data, "Start to process SOS file [{0}]", xmlFileName);
            var startTime = DateTime.Now;
            var processedCount = 0;
            DetailedSOS detailedSOS = null;
            try
            {

                using (var reader = new StreamReader(xmlFileName))
                {
                    var serializer = new XmlSerializer(typeof(DetailedSOS));
                    detailedSOS = (DetailedSOS)serializer.Deserialize(reader);
                    reader.Close();
                }
            }
            catch (Exception ex)
            {
                throw new XmlFileProcessException($"Failed to load Detailed SOS xml file [{xmlFileName}].", xmlFileName, ex);
            }

            if (detailedSOS != null)
            {
                processedCount = ProcessSOS(entityId, detailedSOS);
            }

            MxLogger.LogInformation(MxLogger.LogCategory.Data, "End to process SOS file [{0}]. Total Seconds : {1}", xmlFileName, (DateTime.Now - startTime).TotalSeconds);
            return processedCount;
        }
        #endregion
        #region Helper
        private int ProcessSOS(int entityId, DetailedSOS detailedSOS)
        {
            int processedCount = 0;
            // Entries are grouped on business date plus order key, so the same key on two days
            // forms two orders. Inside a group, entries are ordered by checkPoint, highest first,
            // and this order decides which duplicate event survives in AddSOSEvent.
            foreach (var order in detailedSOS.StoreTotals.GroupBy(order => new { order.productionBusinessDate, order.ServiceTime.orderKey }).Select(group => new { orderKey = group.Key.orderKey, businessDate = group.Key.productionBusinessDate, sosDetails = group.ToList().OrderByDescending(x => x.checkPoint).ToList() }).ToList())
            {
                try
                {
                    // The order key needs a non-empty part after the first colon that parses as a
                    // long. For "R1:123" the transaction id is 123, while a key with no colon is
                    // skipped and not counted.
                    var sosKey = order.orderKey.Split(':');
                    if (sosKey.Count() < 2 || string.IsNullOrEmpty(sosKey[1])) continue;
                    var transactionId = long.Parse(sosKey[1]);
                    // The business date must be exactly yyyyMMdd. Any parse failure lands in the
                    // catch below, which logs the error and moves on to the next order, so one bad
                    // order does not stop the file.
                    var businessDay = DateTime.ParseExact(order.businessDate, "yyyyMMdd", System.Globalization.CultureInfo.InvariantCulture);
                    AddOrderSOS(entityId, businessDay, transactionId, order.sosDetails);
                    // The count rises even when AddOrderSOS wrote nothing because CheckExists was
                    // true or the header rows were missing.
                    processedCount++;
                }
                catch (Exception ex)
                {
                    MxLogger.LogError(MxLogger.LogCategory.DatabaseIo, "Exception occurred transferring SOS records for EntityID:[{0}]. OrderKey: {1} Exception: {2}", entityId, order.orderKey, ex.ToString());
                }
            }
            return processedCount;
        }
        private void AddOrderSOS(int entityId, DateTime businessDay, long transactionId, List<DetailedSOSStoreTotals> sosDetails)
        {

            // Nothing is built or inserted unless CheckExists reports false for this entity, day
            // and transaction.
            if (!SalesMainService.CheckExists(entityId, businessDay, 0, transactionId, -1))
            {
                // The new rows are derived from the existing transaction. The H record supplies
                // the header fields, and the first S record with subtype OrderStart supplies the
                // start time. If either is missing, only an information log is written.
                var header = SalesMainService.GetTransactionRecords(entityId, businessDay, 0, transactionId, 0);
                var order = header.FirstOrDefault(x => x.RecordType == "H");
                var orderStartTime = header.FirstOrDefault(x => x.RecordType == "S" && x.RecordSubType == SalesServiceType.OrderStart);
                if (order != null && orderStartTime != null)
                {
                    List<Sales> sales = new List<Sales>();
                    // The SOS header starts from the H record, with register, clerk and poll
                    // values cleared, SOS as subtype and PLU code, and TransactionVersion set to
                    // -1.
                    var header1 = new Sales(order)
                    {
                        RecordSubType = SalesTenderType.SOS,
                        RegisterID = 0,
                        PollCount = 0,
                        PollAmount = Decimal.Zero,
                        ClerkID = 0,
                        ClerkName = "",
                        PLUCode = "SOS",
                        Flag = (int)SalesServiceFlags.None,
                        SubTypeDescription = SalesTenderType.SOS,
                        TransactionVersion = -1
                    };
                    sales.Add(header1);
                    // The start row keeps the order-start record's PLUCode, which AddSOSEvent
                    // parses as the reference time for every event row.
                    var startTime = new Sales(header1)
                    {
                        RecordType = Sales.GetRecordType(SalesRecordType.Service),
                        RecordSubType = orderStartTime.RecordSubType,
                        PLUCode = orderStartTime.PLUCode,
                        SubTypeDescription = orderStartTime.SubTypeDescription,
                        PLUCodeID = 0,
                        Flag = (int)SalesServiceFlags.None,
                        PriceLevel = "STLD"
                    };
                    sales.Add(startTime);
                    foreach (var entry in sosDetails)
                    {
                        // A missing or non-numeric itemsCount leaves items at 0 rather than
                        // failing the order.
                        Int32.TryParse(entry.ServiceTime.itemsCount, out int items);
                        var itemsCount = new Sales(header1)
                        {
                            RecordType = Sales.GetRecordType(SalesRecordType.Data),
                            RecordSubType = "SOSInfo",
                            PLUCode = "itemsCount",
                            SubTypeDescription = entry.productionNodeId,
                            PollCount = items,
                            PLUCodeID = 0,
                            Flag = (int)SalesServiceFlags.None,
                            PriceLevel = ""
                        };
                        sales.Add(itemsCount);
                        // Each entry yields one itemsCount row plus up to eight event rows. A null
                        // timing field adds no row.
                        AddSOSEvent(sales, startTime, entry.ServiceTime.untilStore, SalesServiceType.OrderStore, entry.productionNodeId);
                        AddSOSEvent(sales, startTime, entry.ServiceTime.untilRecall, SalesServiceType.OrderRecall, entry.productionNodeId);
                        AddSOSEvent(sales, startTime, entry.ServiceTime.untilTotal, SalesServiceType.OrderTotal, entry.productionNodeId);
                        AddSOSEvent(sales, startTime, entry.ServiceTime.untilPay, SalesServiceType.OrderTender, entry.productionNodeId);
                        AddSOSEvent(sales, startTime, entry.ServiceTime.untilCloseDrawer, SalesServiceType.DrawerClose, entry.productionNodeId);
                        AddSOSEvent(sales, startTime, entry.ServiceTime.untilPrepared, SalesServiceType.OrderPrepared, entry.productionNodeId);
                        AddSOSEvent(sales, startTime, entry.ServiceTime.untilDeliver, SalesServiceType.OrderDeliver, entry.productionNodeId);
                        AddSOSEvent(sales, startTime, entry.ServiceTime.untilServe, SalesServiceType.OrderServe, entry.productionNodeId);
                    }
                    // All rows for the order go to Insert together, after every entry has been
                    // processed. A parse error in any event therefore aborts the whole order
                    // before anything is written.
                    SalesMainService.Insert(sales, false, true);
                }
                else
                {
                    MxLogger.LogInformation(MxLogger.LogCategory.Data, "Sales Order and Start Time not found for EntityId: {0}, BusinessDay: {1}, order: {2}", entityId, businessDay, transactionId);
                }
            }
        }
        private void AddSOSEvent(List<Sales> sales, Sales orderStartTime, string eventTime, string eventType, string productionNodeId)
        {
            if (eventTime != null)
            {
                // The start row's PLUCode must parse as a date and time, and eventTime must parse
                // as whole seconds. Either failure throws up to ProcessSOS.
                var startTime = DateTime.Parse(orderStartTime.PLUCode); //converting startTime string to a datetime
                int pretime = Int32.Parse(eventTime); // initial time in seconds (processing time)
                // Example: a start of 10:00:00 with eventTime "95" gives 10:01:35, formatted on a
                // 24-hour clock, while the raw 95 is kept in PollAmount.
                string adjustedTime = startTime.AddSeconds(pretime).ToString("yyyy-MM-dd HH:mm:ss");  // add seconds to calculate end time
                var recordType = Sales.GetRecordType(SalesRecordType.Service);
                // With duplicate skipping on, an event is dropped when a service row with the same
                // event type and the same seconds is already in the list. Identical timings from
                // several production nodes then give one row, the one from the entry with the
                // highest checkPoint.
                if (NewPOSSOSConfiguration.NewPOSSOSSkipDuplicateEvent)
                {
                    if (sales.Any(x => x.RecordType == recordType && x.RecordSubType == eventType && x.PollAmount == pretime))
                    {
                        return;
                    }
                }
                // The event row starts from the start row, then gets the computed time as PLUCode
                // and the production node id as PriceLevel.
                sales.Add(new Sales(orderStartTime)
                {
                    RecordType = recordType,
                    RecordSubType = eventType,
                    SubTypeDescription = eventType,
                    PollAmount = pretime,
                    PLUCode = adjustedTime,
                    Flag = (int)SalesServiceFlags.None,
                    PriceLevel = productionNodeId
                });
            }
        }

        #endregion
    }
}
