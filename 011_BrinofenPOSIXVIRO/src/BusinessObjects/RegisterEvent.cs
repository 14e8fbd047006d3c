/*
 * Turns a register event XML document into one header row and one detail row. The numeric and date
 * fields are parsed first, with every failure logged together before a single throw. The event
 * type text is parsed as UniqueEventType, and a failure there throws without being logged. A
 * transaction ID is built from the event type, the employee number and the event time. Both rows
 * share that ID, the register and the amount, with the header at sequence 0 and the detail at
 * sequence 1.
 */
using Brinofen.BusinessObjects.LiveLink;
using Brinofen.POS.Common.Base;
using Brinofen.POS.IXVIRO.BusinessObjects.Interface;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml;
using RENVATEC.Utilities;
using UniqueEventType = Brinofen.POS.IXVIRO.IXVIRO.UniqueEventType;

namespace Brinofen.POS.IXVIRO.BusinessObjects
{
    /// <summary>
    /// Business object representing IXVIRO RegisterEvent that can be loaded into SalesMain based on the Poker Reports.
    /// </summary>
    public class RegisterEvent : ISalesMainConvertible
    {
        private ILogger _logger;
        public Sales Header { get; set; }

        private IList<Sales> components = new List<Sales>();

        /// <summary>
        /// entityId is not in the XML; the caller supplies it and it is stored on both rows.
        /// </summary>
        public RegisterEvent(int entityId, XmlDocument registerEventXml, ILogger logger)
        {
            _logger = logger;

            List<string> errors = new List<string>();

            int registerId;
            if (!int.TryParse(registerEventXml.SelectSingleNode("/RegisterEvent/RegisterID").InnerXml, out registerId))
            {
                errors.Add(string.Format("Could not parse RegisterID [{0}] to type int.", registerEventXml.SelectSingleNode("/RegisterEvent/RegisterID").InnerXml));
            }

            decimal amount;
            if (!decimal.TryParse(registerEventXml.SelectSingleNode("/RegisterEvent/Amount").InnerXml, out amount))
            {
                errors.Add(string.Format("Could not parse Amount [{0}] to type decimal.", registerEventXml.SelectSingleNode("/RegisterEvent/Amount").InnerXml));
            }

            DateTime eventTime;
            if (!DateTime.TryParse(registerEventXml.SelectSingleNode("/RegisterEvent/EventTime").InnerXml, out eventTime))
            {
                errors.Add(string.Format("Could not parse EventTime [{0}] to type DateTime.", registerEventXml.SelectSingleNode("/RegisterEvent/EventTime").InnerXml));
            }

            int employeeNumber;
            if (!int.TryParse(registerEventXml.SelectSingleNode("/RegisterEvent/EmployeeNumber").InnerXml, out employeeNumber))
            {
                errors.Add(string.Format("Could not parse Employee Number [{0}] to type int.", registerEventXml.SelectSingleNode("/RegisterEvent/EmployeeNumber").InnerXml));
            }

            DateTime businessDay;
            if (!DateTime.TryParse(registerEventXml.SelectSingleNode("/RegisterEvent/BusinessDay").InnerXml, out businessDay))
            {
                errors.Add(string.Format("Could not parse BusinessDay [{0}] to type DateTime.", registerEventXml.SelectSingleNode("/RegisterEvent/BusinessDay").InnerXml));
            }

            if (errors.Count > 0)
            {
                _logger.LogError(MxLogger.LogCategory.Exception, string.Join(Environment.NewLine, errors.ToArray()));
                throw new System.InvalidCastException("IXVIRO POS - Error parsing incomming RegisterEvent XML.  See error logs for detailed information.");
            }

            // EmployeeName and EventType are read only after the error check, so they are never in
            // the aggregated error log.
            string employeeName = registerEventXml.SelectSingleNode("/RegisterEvent/EmployeeName").InnerXml;
            string eventTypeString = registerEventXml.SelectSingleNode("/RegisterEvent/EventType").InnerXml;

            UniqueEventType eventType;
            try
            {
                // Enum.Parse matches the text case-sensitively against UniqueEventType. Any
                // exception it raises is replaced below by an InvalidCastException naming the bad
                // value.
                eventType = (UniqueEventType)Enum.Parse(typeof(UniqueEventType), eventTypeString);
            }
            catch (Exception)
            {
                throw new System.InvalidCastException(string.Format("Could not parse EventType [{0}] to enum.", eventTypeString));
            }

            // This call also sets the EventType property as a side effect, so that property holds
            // a value only after construction gets this far.
            long transactionId = BuildTransactionId(eventTime, employeeNumber, eventType);

            
            // The header carries the event amount with a count of 0. Its SubTypeDescription is the
            // parsed enum's name, not the raw XML text.
            Header = new Sales
            {
                RecordType = "H",
                RecordSubType = "OperatorEvent",
                TransactionID = transactionId,
                POSTransactionID = transactionId,
                EntityID = entityId,
                RegisterID = registerId,
                ClerkID = employeeNumber,
                ClerkName = employeeName,
                ActualPollDate = eventTime,
                PollCount = 0,
                PollAmount = amount,
                Flag = 0,
                ApplyTax = 0,
                BusinessDay = businessDay,
                TransactionVersion = 0,
                SequenceNo = 0,
                SubTypeDescription = eventType.ToString()
            };

            // The detail row keeps the raw EventType text as its subtype and copies the header's
            // IDs, clerk, amount and business day.
            Sales registerEventRecord = new Sales
            {
                RecordType = "C",
                RecordSubType = eventTypeString,
                TransactionID = Header.TransactionID,
                POSTransactionID = Header.POSTransactionID,
                EntityID = Header.EntityID,
                RegisterID = Header.RegisterID,
                ClerkID = Header.ClerkID,
                ClerkName = Header.ClerkName,
                PollDate = Header.PollDate,
                PollCount = 0,
                PollAmount = Header.PollAmount,
                ItemTax = 0M,
                ApplyTax = 0,
                BusinessDay = Header.BusinessDay,
                TransactionVersion = 0,
                SequenceNo = 1
            };
            AddComponent(registerEventRecord);
        }
        
        public void AddComponent(Sales component)
        {
            components.Add(component);
        }

        /// <summary>
        /// Assigned only inside BuildTransactionId.
        /// </summary>
        public UniqueEventType EventType { get; set; }

        /// <summary>
        /// Joins the enum's integer value, the employee number and the time as yyMMddHHmmss, then
        /// parses the result. Example: event value 2 and employee 15 give "2", "15" and then twelve
        /// time digits, 15 digits in all. Text longer than a long can hold makes long.Parse throw
        /// OverflowException.
        /// </summary>
        private long BuildTransactionId(DateTime eventTime, int employeeNum, UniqueEventType eventTypeEnum)
        {
            EventType = eventTypeEnum;
            return long.Parse(String.Format("{0}{1}{2}", (int)eventTypeEnum, employeeNum, eventTime.ToString("yyMMddHHmmss")));
        }
        
        /// <summary>
        /// Header first, then the one detail row.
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
        /// Fixed at true for register events.
        /// </summary>
        public bool CheckExistTransactionBeforeInsert {
            get
            {
                return true;
            }
        }
    }
}
