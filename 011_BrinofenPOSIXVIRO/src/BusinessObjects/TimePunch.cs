/*
 * Turns an employee time punch XML document into one "T" sales row. POS, BusinessDay and
 * TimePunchTime are parsed, and every failure is logged together before a single throw. The
 * employee number, name, punch type and job code are read as text. A transaction ID is built from
 * a fixed prefix 4, the employee number and the punch time. Only ClockIN and ClockOUT punch types
 * are accepted.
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
    /// Business object representing IXVIRO TimePunch.
    /// </summary>
    public class TimePunch : ISalesMainConvertible
    {
        private ILogger _logger;

        /// <summary>
        /// The only row this object produces. It is filled in by the constructor.
        /// </summary>
        private Sales _punchRecord;

        public TimePunch(int entityId, XmlDocument timePunchXml, ILogger logger)
        {
            _punchRecord = new Sales();

            _logger = logger;

            List<string> errors = new List<string>();

            int pos;
            if (!int.TryParse(timePunchXml.SelectSingleNode("/EmployeeTimePunch/POS").InnerXml, out pos))
            {
                errors.Add(string.Format("Could not parse POS [{0}] to type int.", timePunchXml.SelectSingleNode("/EmployeeTimePunch/POS").InnerXml));
            }

            DateTime businessDay;
            if (!DateTime.TryParse(timePunchXml.SelectSingleNode("/EmployeeTimePunch/BusinessDay").InnerXml, out businessDay))
            {
                errors.Add(string.Format("Could not parse BusinessDay [{0}] to type DateTime.", timePunchXml.SelectSingleNode("/EmployeeTimePunch/BusinessDay").InnerXml));
            }

            DateTime timePunchTime;
            if (!DateTime.TryParse(timePunchXml.SelectSingleNode("/EmployeeTimePunch/TimePunchTime").InnerXml, out timePunchTime))
            {
                errors.Add(string.Format("Could not parse TimePunchTime [{0}] to type DateTime.", timePunchXml.SelectSingleNode("/EmployeeTimePunch/TimePunchTime").InnerXml));
            }

            if (errors.Count > 0)
            {
                _logger.LogError(MxLogger.LogCategory.Exception, string.Join(Environment.NewLine, errors.ToArray()));
                throw new System.InvalidCastException(string.Format("IXVIRO POS - Error parsing incomming TimePunch XML, Node: {0}.  See error logs for detailed information.", "/IXVIRODataPush"));
            }
            
            // These four fields are not checked by the error list above. A non-numeric employee
            // number fails later in Convert.ToInt32 with a FormatException.
            string employeeName = timePunchXml.SelectSingleNode("/EmployeeTimePunch/EmployeeName").InnerXml;
            string employeeNumber = timePunchXml.SelectSingleNode("/EmployeeTimePunch/EmployeeNumber").InnerXml;
            string eventTypeString = timePunchXml.SelectSingleNode("/EmployeeTimePunch/TimePunchType").InnerXml;
            string jobCode = timePunchXml.SelectSingleNode("/EmployeeTimePunch/JobCode").InnerXml;

            // The ID must be built before the row is filled because it sets both TransactionID and
            // POSTransactionID.
            long transactionId = BuildTransactionId(businessDay, entityId, employeeNumber, timePunchTime);
            
            _punchRecord.RecordType = "T";
            _punchRecord.TransactionID = transactionId;
            _punchRecord.POSTransactionID = transactionId;
            _punchRecord.RecordSubType = GetRecordSubType(eventTypeString);
            _punchRecord.EntityID = entityId;
            _punchRecord.RegisterID = pos;
            _punchRecord.ActualPollDate = timePunchTime;
            _punchRecord.ClerkID = Convert.ToInt32(employeeNumber);
            _punchRecord.ClerkName = employeeName;
            _punchRecord.PLUCode = jobCode;
            _punchRecord.BusinessDay = businessDay;
            _punchRecord.TransactionVersion = 0;
        }

        /// <summary>
        /// Formats 4, then the employee number as an int, then the punch time as yyMMddHHmmss, and
        /// parses the result as a long. Example: employee 57 gives "4", "57" and then twelve time
        /// digits, 15 digits in all. An employee number with more than six digits no longer fits in
        /// a long, so the parse throws.
        /// </summary>
        private long BuildTransactionId(DateTime businessDate, int storeId, string employeeNumber, DateTime timePunchTime)
        {
            return long.Parse(String.Format("{0}{1}{2}", 4, Convert.ToInt32(employeeNumber), timePunchTime.ToString("yyMMddHHmmss")));
        }

        /// <summary>
        /// Case-sensitive match: ClockIN maps to S and ClockOUT to E. Any other text throws
        /// InvalidCastException.
        /// </summary>
        private string GetRecordSubType(string timePunchType)
        {
            switch (timePunchType)
            {
                case "ClockIN":
                    return "S";
                case "ClockOUT":
                    return "E";
                default:
                    throw new System.InvalidCastException("Invalid time punch type : " + timePunchType);
            }
        }

        public List<Sales> ToSalesMain()
        {
            return new List<Sales> { _punchRecord };
        }
        
        /// <summary>
        /// Fixed at false for time punches, unlike the other converters shown here.
        /// </summary>
        public bool CheckExistTransactionBeforeInsert
        {
            get
            {
                return false;
            }
        }
    }
}
