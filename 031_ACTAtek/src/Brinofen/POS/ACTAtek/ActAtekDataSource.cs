/*
 * Pulls clock-in and clock-out events from an ACTAtek device over its SOAP RPC endpoint and turns
 * each one into a SalesItemRecord. GetTransactions logs in once and runs two getLogs queries with
 * the same session id. The first query is filtered to IN events and the second to OUT events, and
 * both span from the start date to the current time. Each returned Log is mapped by
 * ConvertLogToSalesItemRecord, and a log that fails to map is dropped from that batch. The session
 * is closed in a finally block, so logout runs even when a query throws.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Brinofen.BusinessObjects.LiveLink;
using Brinofen.POS.ACTAtek.ACTAtekWebReference;
using Brinofen.POS.Common.Base.BusinessObjects;

namespace Brinofen.POS.ACTAtek
{
    /// <summary>
    /// Holds only the device address and credentials. Each web-service call creates its own proxy
    /// aimed at ActatecUrl, so no connection object is shared between calls.
    /// </summary>
    public class ActAtekDataSource : IPosDataSource
    {
        private readonly string _ipAddress;
        private readonly string _userName;
        private readonly string _password;

        public ActAtekDataSource(string ipAddress, string userName, string password)
        {
            _ipAddress = ipAddress;
            _userName = userName;
            _password = password;
        }

        public IEnumerable<SalesItemRecord> GetTransactions(DateTime startDate, int entityId)
        {
            // Starts at 0 so the finally block has a value to pass to Disconnect if Connect
            // throws. In that case logout is attempted with 0, and any error from it is swallowed.
            long sessionId = 0;
            try
            {
                sessionId = Connect();
                var salesItemRecords = new List<SalesItemRecord>();
                // IN records are added before OUT records, so callers get all start events and
                // then all end events, not a time-ordered mix.
                salesItemRecords.AddRange(GetTransactionsStart(startDate, entityId, sessionId));
                salesItemRecords.AddRange(GetTransactionsEnd(startDate, entityId, sessionId));
                return salesItemRecords;
            }
            finally
            {
                Disconnect(sessionId);
            }
        }

        private void Disconnect(long sessionId)
        {
            // Exceptions are swallowed so that a failed logout cannot replace the result, or an
            // exception, coming out of the try block in GetTransactions.
            try
            {
                var aTAteckRpcRouterService = new ACTAtekWebReference.ACTAtek { Url = ActatecUrl };
                aTAteckRpcRouterService.logout(sessionId);
            }
            catch (Exception)
            {
            }
        }


        private IEnumerable<SalesItemRecord> GetTransactionsStart(DateTime startDate, int entityId, long sessionId)
        {
            var logCriteria = GetLogsCriteriaStart(startDate);
            var salesItemRecords = GetSalesItemRecords(logCriteria, entityId, sessionId);
            return salesItemRecords;
        }

        private IEnumerable<SalesItemRecord> GetSalesItemRecords(getLogsCriteria logCriteria, int entityId, long sessionId)
        {
            ACTAtekWebReference.ACTAtek aTAteckRpcRouterService = new ACTAtekWebReference.ACTAtek { Url = ActatecUrl };

            // A failure of the getLogs call itself is not caught here and propagates out through
            // GetTransactions, so a failed OUT query also discards the IN records already fetched.
            var logs = aTAteckRpcRouterService.getLogs(sessionId, logCriteria);
            var salesItemRecords = new List<SalesItemRecord>();
            foreach (var log in logs)
            {
                try
                {
                    // int.Parse on log.userID throws for a non-numeric id, and the catch then
                    // skips only that log.
                    salesItemRecords.Add(ConvertLogToSalesItemRecord(log, entityId));
                }
                catch
                {
                    //Log will get picked up again next time
                }
            }
            return salesItemRecords;
        }

        private IEnumerable<SalesItemRecord> GetTransactionsEnd(DateTime startDate, int entityId, long sessionId)
        {
            var logCriteria = GetLogsCriteriaEnd(startDate);
            var salesItemRecords = GetSalesItemRecords(logCriteria, entityId, sessionId);
            return salesItemRecords;
        }

        private static SalesItemRecord ConvertLogToSalesItemRecord(Log log, int entityId)
        {
            // TransactionId is the log timestamp written as yyyyMMddHHmmss and read as a 14-digit
            // long, so two logs in the same second share it. POSTransactionId carries the device's
            // logID. RecordSubType and SubTypeDescription both get the same code, and PollDate is
            // the local time of conversion, not of the event.
            var salesItemRecord = new SalesItemRecord
            {
                RecordType = SalesRecordType.UserDefined1,
                RecordSubType = EventTypeToRecordSubType(log.trigger),
                TransactionId = long.Parse(log.timestamp.ToString("yyyyMMddHHmmss")),
                POSTransactionId = log.logID,
                CustomerId = string.Empty,
                ItemTax = 0,
                EntityId = entityId,
                RegisterId = 0,
                ClerkId = int.Parse(log.userID),
                ClerkName = log.userID,
                PollDate = DateTime.Now.ToString("dd-MMM-yyyy HH:mm:ss"),
                PLUCode = string.Empty,
                PLUCodeID = 0,
                PollCount = 0,
                PollAmount = 0,
                Synced = 0,
                ApplyTax = 0,
                SubTypeDescription = EventTypeToRecordSubType(log.trigger),
                TransactionVerion = 0,
                BusinessDay = log.timestamp.ToString("dd-MMM-yyyy HH:mm:ss")
            };
            return salesItemRecord;
        }

        /// <summary>
        /// Maps IN to "S" and OUT to "E", and any other trigger yields the literal "Undefined".
        /// </summary>
        private static string EventTypeToRecordSubType(eventType trigger)
        {
            if (trigger == eventType.IN)
            {
                return "S";
            }

            if (trigger == eventType.OUT)
            {
                return "E";
            }

            return "Undefined";
        }

        public getLogsCriteria GetLogsCriteriaStart(DateTime startDate)
        {
            var logsCriteria = GetLogsCriteria(startDate, eventType.IN);
            return logsCriteria;
        }

        private static getLogsCriteria GetLogsCriteriaEnd(DateTime startDate)
        {
            var logsCriteria = GetLogsCriteria(startDate, eventType.OUT);
            return logsCriteria;
        }

        /// <summary>
        /// Queries from startDate up to the moment of the call. The Specified flags tell the
        /// generated SOAP proxy which optional fields to send: from, to and trigger are sent, while
        /// departmentID is left out.
        /// </summary>
        private static getLogsCriteria GetLogsCriteria(DateTime startDate, eventType eventType)
        {
            var getLogsCriteria = new getLogsCriteria
            {
                from = startDate,
                to = DateTime.Now,
                departmentID = 0,
                departmentIDSpecified = false,
                employeeID = string.Empty,
                employeeName = string.Empty,
                fromSpecified = true,
                toSpecified = true,
                trigger = eventType,
                triggerSpecified = true
            };
            return getLogsCriteria;
        }

        /// <summary>
        /// The returned session id is what getLogs and logout need. An exception from login
        /// propagates out of GetTransactions before any query runs.
        /// </summary>
        private long Connect()
        {
            var aTAteckRpcRouterService = new ACTAtekWebReference.ACTAtek { Url = ActatecUrl };
            var sessionId = aTAteckRpcRouterService.login(_userName, _password);
            return sessionId;
        }

        /// <summary>
        /// Rebuilt from the stored IP address on each use, which is inserted as the host of a plain
        /// HTTP URL to the cgi-bin/rpcrouter path.
        /// </summary>
        private string ActatecUrl => $"http://{_ipAddress}/cgi-bin/rpcrouter";
    }
}
