/*
 * Turns a pushed refund XML document into sales rows that reverse an order already stored. The
 * constructor parses and checks the fields first, then loads the original order's header record
 * and reuses it as a negated header with a raised transaction version. A refund equal to the
 * original amount negates each stored item and tender row and adds a Refunds row. A smaller refund
 * adds only Refunds, Tax and Payment rows. ToSalesMain then returns the header followed by the
 * rows in the order they were added. A missing element makes SelectSingleNode return null, so
 * reading InnerXml throws instead of adding to the error list.
 */
using Brinofen.BusinessObjects.LiveLink;
using Brinofen.POS.Common.Base;
using Brinofen.POS.IXVIRO.BusinessObjects.Interface;
using Brinofen.POS.IXVIRO.Repositories;
using Brinofen.Services.LiveLink;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml;
using RENVATEC.Utilities;

namespace Brinofen.POS.IXVIRO.BusinessObjects
{
    /// <summary>
    /// Business object representing IXVIRO Refund.
    /// </summary>
    public class Refund : ISalesMainConvertible
    {
        private ILogger _logger;
        /// <summary>
        /// Header loaded from the original order, with its amount negated and its version raised by
        /// one. ToSalesMain always puts it first.
        /// </summary>
        private Sales Header { get; set; }

        /// <summary>
        /// Rows built by the constructor. Each one carries the new transaction version and a
        /// sequence number set once construction ends.
        /// </summary>
        private IList<Sales> components = new List<Sales>();

        public Refund(XmlDocument refundXml, ILogger logger)
        {
            _logger = logger;

            // Parse failures are gathered here so that one log entry can report every bad field
            // before the single throw below.
            List<string> errors = new List<string>();

            int pos;
            if (!int.TryParse(refundXml.SelectSingleNode("/IXVIRODataPush/POS").InnerXml, out pos))
            {
                errors.Add(string.Format("Could not parse POS [{0}] to type int.", refundXml.SelectSingleNode("/IXVIRODataPush/POS").InnerXml));
            }

            DateTime refundTime;
            if (!DateTime.TryParse(refundXml.SelectSingleNode("/IXVIRODataPush/RefundTime").InnerXml, out refundTime))
            {
                errors.Add(string.Format("Could not parse RefundTime [{0}] to type DateTime.", refundXml.SelectSingleNode("/IXVIRODataPush/RefundTime").InnerXml));
            }

            decimal amount;
            if (!decimal.TryParse(refundXml.SelectSingleNode("/IXVIRODataPush/RefundPayment/RefundAmount").InnerXml, out amount))
            {
                errors.Add(string.Format("Could not parse Amount [{0}] to type decimal.", refundXml.SelectSingleNode("/IXVIRODataPush/RefundPayment/RefundAmount").InnerXml));
            }

            decimal taxAmount;
            if (!decimal.TryParse(refundXml.SelectSingleNode("/IXVIRODataPush/TaxAmount").InnerXml, out taxAmount))
            {
                errors.Add(string.Format("Could not parse TaxAmount [{0}] to type decimal.", refundXml.SelectSingleNode("/IXVIRODataPush/TaxAmount").InnerXml));
            }

            // A missing or non-numeric clock-in number is not an error; the clerk ID falls back to
            // 0.
            int employeeClockin;
            if (!int.TryParse(refundXml.SelectSingleNode("/IXVIRODataPush/EmployeeClockin").InnerXml, out employeeClockin))
            {
                employeeClockin = 0;
            }
            
            // The employee name and the refund code are taken as raw text and never checked.
            string employeeName = refundXml.SelectSingleNode("/IXVIRODataPush/EmployeeName").InnerXml;

            long orderNo;
            if (!long.TryParse(refundXml.SelectSingleNode("/IXVIRODataPush/OrderNo").InnerXml, out orderNo))
            {
                errors.Add(string.Format("Could not parse OrderNo [{0}] to type long.", refundXml.SelectSingleNode("/IXVIRODataPush/OrderNo").InnerXml));
            }

            DateTime businessDate;
            if (!DateTime.TryParse(refundXml.SelectSingleNode("/IXVIRODataPush/BusinessDate").InnerXml, out businessDate))
            {
                errors.Add(string.Format("Could not parse BusinessDate [{0}] to type DateTime.", refundXml.SelectSingleNode("/IXVIRODataPush/BusinessDate").InnerXml));
            }

            string refundCode = refundXml.SelectSingleNode("/IXVIRODataPush/RefundPayment/RefundCode").InnerXml;

            // Any collected error stops construction before the repository is queried, so no
            // partial object exists.
            if (errors.Count > 0)
            {
                _logger.LogError(MxLogger.LogCategory.Exception, string.Join(Environment.NewLine, errors.ToArray()));
                throw new System.InvalidCastException("IXVIRO POS - Error parsing incomming Refund XML.  See error logs for detailed information.");
            }

            // The "H" argument asks for the original order's header record. The clock-in time,
            // clerk and a count of -1 then overwrite its values to mark this as a reversal.
            Sales originalRefundOrder = new Sales(SalesMainRepository.GetOriginalOrderRecord(orderNo, businessDate, "H"))
            {
                ActualPollDate = refundTime,
                ClerkID = employeeClockin,
                ClerkName = employeeName,
                PollCount = -1
            };

            // The original amount and version are kept here because the next lines overwrite both
            // on the header. Example: original amount 40.00 at version 2 with a refund of 25.00
            // gives a header amount of -25.00 and a new version of 3.
            decimal originalPollAmount = originalRefundOrder.PollAmount;
            int originalTransactionVersion = originalRefundOrder.TransactionVersion;
            originalRefundOrder.PollAmount = amount * -1;
            // The prefix increment raises the header's own TransactionVersion and also returns the
            // new value, which every row built below reuses.
            int newTransactionVersion = ++originalRefundOrder.TransactionVersion;

            Header = originalRefundOrder;

            // Header is the only thing that needs to be scaled if we are noting a partial refund.
            if (originalPollAmount == amount)
            {
                // Only a full refund reaches here, with an exact decimal match so that 40.00
                // equals 40. The rows are read at the original version, saved before the
                // increment, so the stored sale is found rather than the new version.
                List<Sales> mainRecords = SalesMainService.GetTransactionRecords(originalRefundOrder.EntityID, originalRefundOrder.BusinessDay, originalRefundOrder.RegisterID, originalRefundOrder.TransactionID, originalTransactionVersion);
                foreach (var mainRecord in mainRecords)
                {
                    // Only record types I, F and IV are reversed. Other rows, including the
                    // original header, are skipped because Header already stands for them.
                    if (mainRecord.RecordType == "I" || mainRecord.RecordType == "F" || mainRecord.RecordType == "IV")
                    {
                        // Each copy negates count, amount and ItemTax and takes the clerk, poll
                        // date and business day from the new header. An ItemTax of
                        // decimal.MinValue is passed through unchanged instead of being negated.
                        Sales scaledRecord = new Sales
                        {
                            RecordType = mainRecord.RecordType,
                            RecordSubType = mainRecord.RecordSubType,
                            SubTypeDescription = mainRecord.SubTypeDescription,
                            TransactionID = mainRecord.TransactionID,
                            POSTransactionID = mainRecord.POSTransactionID,
                            EntityID = mainRecord.EntityID,
                            RegisterID = mainRecord.RegisterID,
                            ClerkID = originalRefundOrder.ClerkID,
                            ClerkName = originalRefundOrder.ClerkName,
                            PollDate = originalRefundOrder.PollDate,
                            PLUCode = mainRecord.PLUCode,
                            PollCount = mainRecord.PollCount * -1,
                            PollAmount = mainRecord.PollAmount * -1,
                            BusinessDay = originalRefundOrder.BusinessDay,
                            ItemTax = mainRecord.ItemTax == decimal.MinValue ? decimal.MinValue : mainRecord.ItemTax * -1,
                            ApplyTax = mainRecord.ApplyTax,
                            TransactionVersion = newTransactionVersion
                        };
                        AddComponent(scaledRecord);
                    }
                }

                // This row records the refund itself with a positive amount and a count of 1, next
                // to the negated rows added above.
                Sales refundRecord = new Sales
                {
                    RecordType = "F",
                    RecordSubType = "Refunds",
                    SubTypeDescription = "Refunds",
                    TransactionID = Header.TransactionID,
                    POSTransactionID = Header.POSTransactionID,
                    EntityID = Header.EntityID,
                    RegisterID = Header.RegisterID,
                    ClerkID = Header.ClerkID,
                    ClerkName = Header.ClerkName,
                    PollDate = Header.PollDate,
                    PLUCode = refundCode,
                    PollCount = 1,
                    PollAmount = amount,
                    BusinessDay = Header.BusinessDay,
                    ItemTax = 0M,
                    ApplyTax = Header.ApplyTax,
                    TransactionVersion = newTransactionVersion
                };
                AddComponent(refundRecord);
            }
            else
            {
                // If the amounts differ the stored rows are not touched, and only the summary rows
                // from AddPartialRefund are added.
                AddPartialRefund(refundCode, taxAmount, amount, newTransactionVersion);
            }

            // Rows are numbered 0, 1, 2 in the order they were added. Rows added later through
            // AddComponent are not numbered here.
            int sequenceNo = 0;
            foreach (var item in components)
            {
                item.SequenceNo = sequenceNo++;
            }
        }

        /// <summary>
        /// Adds three rows for a partial refund: Refunds at +refundAmount, Tax at -taxAmount with
        /// count -1, and Payment at -refundAmount with count -1. Example: refunding 15.00 with 1.20
        /// tax gives +15.00, -1.20 and -15.00. The method reads Header, so it must run after Header
        /// is assigned.
        /// </summary>
        private void AddPartialRefund(string refundCode, decimal taxAmount, decimal refundAmount, int newTransactionVersion)
        {
            Sales refundRecord = new Sales
            {
                RecordType = "F",
                RecordSubType = "Refunds",
                SubTypeDescription = "Refunds",
                TransactionID = Header.TransactionID,
                POSTransactionID = Header.POSTransactionID,
                EntityID = Header.EntityID,
                RegisterID = Header.RegisterID,
                ClerkID = Header.ClerkID,
                ClerkName = Header.ClerkName,
                PollDate = Header.PollDate,
                PLUCode = refundCode,
                PollCount = 1,
                PollAmount = refundAmount,
                BusinessDay = Header.BusinessDay,
                ItemTax = 0M,
                ApplyTax = Header.ApplyTax,
                TransactionVersion = newTransactionVersion
            };
            AddComponent(refundRecord);

            // The tax amount comes straight from the XML TaxAmount field and is only negated, not
            // computed from the refund.
            Sales refundTax = new Sales
            {
                RecordType = "F",
                RecordSubType = "Tax",
                SubTypeDescription = "Tax",
                TransactionID = Header.TransactionID,
                POSTransactionID = Header.POSTransactionID,
                EntityID = Header.EntityID,
                RegisterID = Header.RegisterID,
                ClerkID = Header.ClerkID,
                ClerkName = Header.ClerkName,
                PollDate = Header.PollDate,
                PLUCode = "Tax",
                PollCount = -1,
                PollAmount = taxAmount * -1,
                BusinessDay = Header.BusinessDay,
                ItemTax = 0,
                ApplyTax = 0,
                TransactionVersion = newTransactionVersion
            };
            AddComponent(refundTax);

            Sales refundPayment = new Sales
            {
                RecordType = "F",
                RecordSubType = "Payment",
                SubTypeDescription = "Payment",
                TransactionID = Header.TransactionID,
                POSTransactionID = Header.POSTransactionID,
                EntityID = Header.EntityID,
                RegisterID = Header.RegisterID,
                ClerkID = Header.ClerkID,
                ClerkName = Header.ClerkName,
                PollDate = Header.PollDate,
                PLUCode = refundCode,
                PollCount = -1,
                PollAmount = refundAmount * -1,
                BusinessDay = Header.BusinessDay,
                ItemTax = 0,
                ApplyTax = 0,
                TransactionVersion = newTransactionVersion
            };
            AddComponent(refundPayment);
        }

        /// <summary>
        /// Appends to the shared component list without setting a sequence number.
        /// </summary>
        public void AddComponent(Sales component)
        {
            components.Add(component);
        }
       
        /// <summary>
        /// Returns a new list each call, but the Sales objects in it are the same instances this
        /// object holds.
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
        /// Fixed at true for refunds.
        /// </summary>
        public bool CheckExistTransactionBeforeInsert {
            get
            {
                return true;
            }
        }
    }
}
