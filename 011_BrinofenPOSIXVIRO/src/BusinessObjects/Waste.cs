/*
 * Turns a waste XML document into one product event header and one P/Waste row per OrderDetails
 * element. Header fields are parsed first, and every failure is logged together before a single
 * throw. The order number becomes the transaction ID and the unique transaction text becomes the
 * header's PLUCode. Each detail row copies the header's IDs and takes its product, quantity and
 * sequence from its own element. Money amounts are always 0.
 */
using Brinofen.BusinessObjects.LiveLink;
using Brinofen.POS.Common.Base;
using Brinofen.POS.IXVIRO.BusinessObjects.Interface;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml;
using RENVATEC.Utilities;

namespace Brinofen.POS.IXVIRO.BusinessObjects
{
    /// <summary>
    /// Business object representing IXVIRO Waste.
    /// </summary>
    public class Waste : ISalesMainConvertible
    {
        private ILogger _logger;

        /// <summary>
        /// Header built by the constructor and returned first by ToSalesMain.
        /// </summary>
        private Sales Header { get; set; }

        private IList<Sales> components = new List<Sales>();

        public Waste(int entityId, XmlDocument wasteXml, ILogger logger)
        {
            _logger = logger;

            List<string> errors = new List<string>();

            int pos;
            if (!int.TryParse(wasteXml.SelectSingleNode("/IXVIRODataPush/POS").InnerXml, out pos))
            {
                errors.Add(string.Format("Could not parse POS [{0}] to type int.", wasteXml.SelectSingleNode("/IXVIRODataPush/POS").InnerXml));
            }

            DateTime wasteTime;
            if (!DateTime.TryParse(wasteXml.SelectSingleNode("/IXVIRODataPush/WasteTime").InnerXml, out wasteTime))
            {
                errors.Add(string.Format("Could not parse WasteTime [{0}] to type DateTime.", wasteXml.SelectSingleNode("/IXVIRODataPush/WasteTime").InnerXml));
            }

            int employeeClockin;
            // A missing or non-numeric clock-in number becomes clerk ID 0 and is not an error.
            if (!int.TryParse(wasteXml.SelectSingleNode("/IXVIRODataPush/EmployeeClockin").InnerXml, out employeeClockin))
            {
                employeeClockin = 0;
            }
            
            long orderNo;
            if (!long.TryParse(wasteXml.SelectSingleNode("/IXVIRODataPush/OrderNo").InnerXml, out orderNo))
            {
                errors.Add(string.Format("Could not parse OrderNo [{0}] to type long.", wasteXml.SelectSingleNode("/IXVIRODataPush/OrderNo").InnerXml));
            }

            DateTime businessDate;
            if (!DateTime.TryParse(wasteXml.SelectSingleNode("/IXVIRODataPush/BusinessDate").InnerXml, out businessDate))
            {
                errors.Add(string.Format("Could not parse BusinessDate [{0}] to type DateTime.", wasteXml.SelectSingleNode("/IXVIRODataPush/BusinessDate").InnerXml));
            }

            if (errors.Count > 0)
            {
                _logger.LogError(MxLogger.LogCategory.Exception, string.Join(Environment.NewLine, errors.ToArray()));
                throw new System.InvalidCastException("IXVIRO POS - Error parsing incomming Waste XML.  See error logs for detailed information.");
            }

            // Read after validation as raw text and stored unchecked in the header's PLUCode.
            string uniqueId = wasteXml.SelectSingleNode("/IXVIRODataPush/UniqueTransID").InnerXml;

            // Header sequence is 0 and amount is 0. Only the detail rows carry quantities.
            Header = new Sales
            {
                RecordType = "H",
                RecordSubType = "ProductEvent",
                TransactionID = orderNo,
                POSTransactionID = orderNo,
                EntityID = entityId,
                RegisterID = pos,
                ClerkID = employeeClockin,
                ActualPollDate = wasteTime,
                PollCount = 0,
                PollAmount = 0M,
                PLUCode = uniqueId,
                Flag = 0,
                ApplyTax = 0,
                BusinessDay = businessDate,
                TransactionVersion = 0,
                SequenceNo = 0
            };

            // With no OrderDetails elements the loop does nothing and only the header is produced.
            XmlNodeList orderDetails = wasteXml.SelectNodes("/IXVIRODataPush/OrderDetails");
            foreach (XmlNode detail in orderDetails)
            {
                int orderSequence;
                if (!int.TryParse(detail.SelectSingleNode("OrderSeq").InnerXml, out orderSequence))
                {
                    errors.Add(string.Format("Could not parse OrderSeq [{0}] to type int.", detail.SelectSingleNode("OrderSeq").InnerXml));
                }

                string orderPlu = detail.SelectSingleNode("OrderProd").InnerXml;

                decimal totalPrice;
                if (!decimal.TryParse(detail.SelectSingleNode("TotalPrice").InnerXml, out totalPrice))
                {
                    errors.Add(string.Format("Could not parse TotalPrice [{0}] to type decimal.", detail.SelectSingleNode("TotalPrice").InnerXml));
                }

                double quantity;
                if (!double.TryParse(detail.SelectSingleNode("Quantity").InnerXml, out quantity))
                {
                    errors.Add(string.Format("Could not parse Quantity [{0}] to type double.", detail.SelectSingleNode("Quantity").InnerXml));
                }

                // The list was empty when the loop began, so the first detail with a bad field
                // throws at once, and the log holds only that detail's errors. Rows built from
                // earlier details are discarded along with the object.
                if (errors.Count > 0)
                {
                    _logger.LogError(MxLogger.LogCategory.Exception, string.Join(Environment.NewLine, errors.ToArray()));
                    throw new System.InvalidCastException("IXVIRO POS - Error parsing incomming Waste XML.  See error logs for detailed information.");
                }

                // Quantity goes into PollCount as a double. SequenceNo is taken from OrderSeq
                // unchanged, so any gaps or repeats in the XML pass straight through.
                Sales component = new Sales
                {
                    RecordType = "P",
                    RecordSubType = "Waste",
                    SubTypeDescription = "Waste",
                    TransactionID = Header.TransactionID,
                    POSTransactionID = Header.POSTransactionID,
                    EntityID = Header.EntityID,
                    RegisterID = Header.RegisterID,
                    ClerkID = Header.ClerkID,
                    PollDate = Header.PollDate,
                    PollCount = quantity,
                    PollAmount = 0M,
                    ItemTax = 0M,
                    ApplyTax = 0,
                    PLUCode = orderPlu,
                    BusinessDay = Header.BusinessDay,
                    TransactionVersion = 0,
                    SequenceNo = orderSequence
                };
                AddComponent(component);
            }
        }

        public void AddComponent(Sales component)
        {
            components.Add(component);
        }

        /// <summary>
        /// Header first, then the detail rows in document order.
        /// </summary>
        public List<Sales> ToSalesMain()
        {
            List<Sales> results = new List<Sales>();

            results.Add(Header);
            if (components.Any())
            {
                // Add Components
                results.AddRange(components);
            }
            return results;
        }
        
        /// <summary>
        /// Fixed at true for waste.
        /// </summary>
        public bool CheckExistTransactionBeforeInsert {
            get
            {
                return true;
            }
        }
    }
}
