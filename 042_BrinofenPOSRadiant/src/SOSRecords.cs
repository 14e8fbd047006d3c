/*
 * Turns one speed-of-service entry from the Radiant export into a sales header record plus one
 * control detail record for each recorded step: start, store, recall, bump, pay and hold. It then
 * writes them to the sales table inside one SQL transaction. All state lives in static properties,
 * so each entry needs Reset, then Fill, then ProcessSOS, with EntityId set before the first call.
 * Fill parses the entry into those properties, and GetSOSHeader and GetSOSDetail build records
 * from them. ProcessSOS drops detail records already stored for the same transaction and hands the
 * rest to Submit. Nothing is written when no step time was parsed or every detail record is
 * already stored.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using RENVATEC.Utilities;
using Brinofen.BusinessObjects.LiveLink;
using Brinofen.Common.Data;
using Brinofen.POS.Common;
using SalesRecordType = Brinofen.BusinessObjects.LiveLink.SalesRecordType;
using Brinofen.POS.Radiant.SOS;
using Brinofen.Services.LiveLink;

namespace Brinofen.POS.Radiant
{
    internal class SOSRecords
    {
        // mandatory properties
        public static int EntityId { get; set; }
        /// <summary>
        /// Reset never clears this, because Fill always assigns it. It is the business-day key for
        /// the duplicate lookup and the last fallback for the header PollDate.
        /// </summary>
        private static DateTime BusinessDate { get; set; }
        private static Int64 POSTransactionID { get; set; }
        /// <summary>
        /// Fixed at 1, so every SOS header and the duplicate lookup use register 1 whatever
        /// terminal the export names. The terminals of the export survive only as Flag values on
        /// the detail records.
        /// </summary>
        private static int RegisterNumber { get { return 1; } }

        private static int ClerkID { get; set; }
        private static string ClerkName { get; set; }
        private static SalesServiceType ServiceFlag { get; set; }

        /// <summary>
        /// Used only as the header PollDate fallback when TranStartTime is missing or does not
        /// parse. It never produces a detail record.
        /// </summary>
        private static DateTime? StartTimeSegment { get; set; }
        private static DateTime? StartTime { get; set; }
        /// <summary>
        /// Each step's time and terminal id are kept as a nullable pair. A null terminal id becomes
        /// Flag 0 on the detail record through GetValueOrDefault.
        /// </summary>
        private static int? StartRegisterNumber { get; set; }

        private static bool ValidSOSTran { get; set; }
        private static bool QualifyingTran { get; set; }

        private static DateTime? StoreTime { get; set; }
        private static int? StoreRegisterNumber { get; set; }

        private static DateTime? RecallTime { get; set; }
        private static int? RecallRegisterNumber { get; set; }

        private static DateTime? BumpTime { get; set; }
        private static int? BumpRegisterNumber { get; set; }

        private static DateTime? PayTime { get; set; }
        private static int? PayRegisterNumber { get; set; }

        private static DateTime? HoldTime { get; set; }
        private static int? HoldRegisterNumber { get; set; }

        /// <summary>
        /// Decides whether a stored record and a new detail record describe the same step. Two
        /// nulls count as equal, and one null against a value does not.
        /// </summary>
        private static bool AreDuplicateDetailSOSRecords(Sales sosDetail1, Sales sosDetail2)
        {
            if (sosDetail1 == null)
            {
                return (sosDetail2 == null);
            }

            if (sosDetail2 == null)
            {
                return false;
            }

            // Detail records carry the formatted timestamp in PLUCode and the terminal id in Flag.
            // A match therefore means the same step at the same second on the same terminal.
            // TransactionVersion, PollCount and the other fields are not compared, so a re-import
            // is recognised even after the version has changed.
            return (sosDetail1.RecordType == sosDetail2.RecordType &&
                    sosDetail1.RecordSubType == sosDetail2.RecordSubType &&
                    sosDetail1.Flag == sosDetail2.Flag &&
                    sosDetail1.PLUCode == sosDetail2.PLUCode);
        }

        /// <summary>
        /// Only assigns and never clears. Any optional time or terminal left by the previous entry
        /// survives unless Reset ran first, which SOSXML does before every Fill.
        /// </summary>
        public static void Fill(RadiantDocumentSpeedOfService sosInfo)
        {
            // DateTime.Parse throws on a malformed business date, so the exception leaves Fill
            // before the sequence number or clerk are set.
            BusinessDate = DateTime.Parse(sosInfo.BusinessDate);
            POSTransactionID = sosInfo.TranSequenceNumber;
            ClerkID = sosInfo.OperatorId;
            // Builds the name as "last, first". Missing name parts simply leave blanks around the
            // comma.
            ClerkName = string.Format("{0}, {1}", sosInfo.OperatorLastName, sosInfo.OperatorFirstName);
            ServiceFlag = RadiantServices.ConvertToSalesServiceType(sosInfo.DestinationId);

            DateTime ts;
            // An empty or unparsable time leaves the property untouched (null after Reset), so
            // that step gets no detail record. The same pattern repeats for each of the other
            // times below.
            if (!string.IsNullOrEmpty(sosInfo.StartTimeSegment) && DateTime.TryParse(sosInfo.StartTimeSegment, out ts))
            {
                StartTimeSegment = ts;
            }

            if (!string.IsNullOrEmpty(sosInfo.TranStartTime) && DateTime.TryParse(sosInfo.TranStartTime, out ts))
            {
                StartTime = ts;
            }
            // The TranStartTerminalIdSpecified flag follows the XmlSerializer pattern for optional
            // value elements. The terminal id is only copied when the element was present in the
            // XML.
            if (sosInfo.TranStartTerminalIdSpecified)
            {
                StartRegisterNumber = sosInfo.TranStartTerminalId;
            }

            ValidSOSTran = sosInfo.ValidSOSTran != 0;
            QualifyingTran = sosInfo.QualifyingTran != 0;

            if (!string.IsNullOrEmpty(sosInfo.TranStoreTime) && DateTime.TryParse(sosInfo.TranStoreTime, out ts))
            {
                StoreTime = ts;
            }
            if (sosInfo.TranStoreTerminalIdSpecified)
            {
                StoreRegisterNumber = sosInfo.TranStoreTerminalId;
            }

            if (!string.IsNullOrEmpty(sosInfo.TranRecallTime) && DateTime.TryParse(sosInfo.TranRecallTime, out ts))
            {
                RecallTime = ts;
            }
            if (sosInfo.TranRecallTerminalIdSpecified)
            {
                RecallRegisterNumber = sosInfo.TranRecallTerminalId;
            }

            if (!string.IsNullOrEmpty(sosInfo.TranBumpTime) && DateTime.TryParse(sosInfo.TranBumpTime, out ts))
            {
                BumpTime = ts;
            }
            if (sosInfo.TranBumpTerminalIdSpecified)
            {
                BumpRegisterNumber = sosInfo.TranBumpTerminalId;
            }

            if (!string.IsNullOrEmpty(sosInfo.TranPayTime) && DateTime.TryParse(sosInfo.TranPayTime, out ts))
            {
                PayTime = ts;
            }
            if (sosInfo.TranPayTerminalIdSpecified)
            {
                PayRegisterNumber = sosInfo.TranPayTerminalId;
            }

            if (!string.IsNullOrEmpty(sosInfo.TranHoldTime) && DateTime.TryParse(sosInfo.TranHoldTime, out ts))
            {
                HoldTime = ts;
            }
            if (sosInfo.TranHoldTerminalIdSpecified)
            {
                HoldRegisterNumber = sosInfo.TranHoldTerminalId;
            }
        }

        /// <summary>
        /// Creates one Control record per non-null time, in the fixed order start, store, recall,
        /// bump, pay, hold. Each record starts as a copy of the header through Sales(header) and
        /// then overrides type, subtype, PLUCode, PollCount and Flag. For example, with only a
        /// start time of 21:05:07 on terminal 3 and a pay time with no terminal, it returns two
        /// records: FirstItem with Flag 3 and AmountTender with Flag 0.
        /// </summary>
        private static SalesList GetSOSDetail(Sales header)
        {
            var sosDetail = new SalesList();

            if (StartTime != null)
            {
                sosDetail.Add(new Sales(header)
                {
                    RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Control),
                    SubTypeDescription = @"StartTime",
                    RecordSubType = @"FirstItem",
                    PLUCode = StartTime.Value.ToString("yyyy-MM-dd HH:mm:ss"),
                    PollCount = 1.0,
                    Flag = StartRegisterNumber.GetValueOrDefault()
                });
            }

            if (StoreTime != null)
            {
                sosDetail.Add(new Sales(header)
                {
                    RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Control),
                    SubTypeDescription = @"StoreTime",
                    RecordSubType = @"StoredOrder",
                    PLUCode = StoreTime.Value.ToString("yyyy-MM-dd HH:mm:ss"),
                    PollCount = 1.0,
                    Flag = StoreRegisterNumber.GetValueOrDefault()
                });
            }

            if (RecallTime != null)
            {
                sosDetail.Add(new Sales(header)
                {
                    RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Control),
                    SubTypeDescription = @"RecallTime",
                    RecordSubType = @"RecalledOrder",
                    PLUCode = RecallTime.Value.ToString("yyyy-MM-dd HH:mm:ss"),
                    PollCount = 1.0,
                    Flag = RecallRegisterNumber.GetValueOrDefault()
                });
            }

            if (BumpTime != null)
            {
                sosDetail.Add(new Sales(header)
                {
                    RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Control),
                    SubTypeDescription = @"BumpTime",
                    RecordSubType = @"AssemblyBump",
                    PLUCode = BumpTime.Value.ToString("yyyy-MM-dd HH:mm:ss"),
                    PollCount = 1.0,
                    Flag = BumpRegisterNumber.GetValueOrDefault()
                });
            }

            if (PayTime != null)
            {
                sosDetail.Add(new Sales(header)
                {
                    RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Control),
                    SubTypeDescription = @"PayTime",
                    RecordSubType = @"AmountTender",
                    PLUCode = PayTime.Value.ToString("yyyy-MM-dd HH:mm:ss"),
                    PollCount = 1.0,
                    Flag = PayRegisterNumber.GetValueOrDefault()
                });
            }

            if (HoldTime != null)
            {
                sosDetail.Add(new Sales(header)
                {
                    RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Control),
                    SubTypeDescription = @"HoldTime",
                    RecordSubType = @"HeldOrder",
                    PLUCode = HoldTime.Value.ToString("yyyy-MM-dd HH:mm:ss"),
                    PollCount = 1.0,
                    Flag = HoldRegisterNumber.GetValueOrDefault()
                });
            }

            return sosDetail;
        }

        /// <summary>
        /// Builds the SOS header from the values set by Fill. The header PLUCode holds the service
        /// type name produced by RadiantServices, and poll values are zero. The TransactionVersion
        /// of -1 is a placeholder that ProcessSOS overwrites.
        /// </summary>
        private static Sales GetSOSHeader()
        {
            var header = new Sales()
            {
                RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Header),
                TransactionID = POSTransactionID,
                RecordSubType = @"SOS",
                EntityID = EntityId,
                RegisterID = RegisterNumber,
                PollCount = 0.0,
                PollAmount = 0.0m,
                ClerkID = ClerkID,
                ClerkName = ClerkName,
                CustomerID = string.Empty,
                Synced = 0,
                PLUCodeID = 0,
                PLUCode = ServiceFlag.ToString(),
                SequenceNo = 0,
                Flag = 0,
                ApplyTax = 0,
                ItemTax = 0.0m,
                PriceLevel = string.Empty,
                DateAdded = DateTime.Now,
                SubTypeDescription = @"SOS",
                POSTransactionID = POSTransactionID,
                TransactionVersion = -1,
                SyncToken = null,
                ParentId = 0,
                BusinessDay = BusinessDate
            };

            // PollDate falls back from the transaction start time to the time segment and finally
            // to the business date. An entry with no parsed start time but a segment of 14:00 is
            // therefore dated at 14:00.
            if (StartTime != null)
            {
                header.PollDate = StartTime.Value.ToString("yyyy-MM-dd HH:mm:ss");
            }
            else if (StartTimeSegment != null)
            {
                header.PollDate = StartTimeSegment.Value.ToString("yyyy-MM-dd HH:mm:ss");
            }
            else
            {
                header.PollDate = BusinessDate.ToString("yyyy-MM-dd HH:mm:ss");
            }

            return header;
        }

        public static void ProcessSOS()
        {
            // header record
            Sales newSOSHeader = GetSOSHeader();
            // detail records
            SalesList newSOSDetailRecords = GetSOSDetail(newSOSHeader);

            // search for duplicated SOS records
            SalesList existingRecords = SalesMainService.GetTransactionRecords(
                                                                EntityId,
                                                                BusinessDate,
                                                                RegisterNumber,
                                                                POSTransactionID);

            // The new version ends up as min(-1, lowest stored header version - 1). With no stored
            // header it stays -1. A stored header at -1 gives -2, and headers at -1 and -3 give -4
            // whatever their order. Stored headers at 0 or above leave it at -1.
            int transactionVersion = -1;
            foreach (Sales salesRecord in existingRecords)
            {
                if (salesRecord.RecordType == EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Header))
                {
                    if (transactionVersion >= salesRecord.TransactionVersion)
                    {
                        transactionVersion = salesRecord.TransactionVersion - 1;
                    }
                }
                else
                {
                    // remove duplicates (if tran has the same tran version and item data)
                    for (int i = newSOSDetailRecords.Count - 1; i >= 0; i--)
                    {
                        if (AreDuplicateDetailSOSRecords(salesRecord, newSOSDetailRecords[i]))
                        {
                            newSOSDetailRecords.RemoveAt(i);
                        }
                    }
                }
            }

            // An empty list means every step is already stored, or that no step time was parsed.
            // In either case no header is written either.
            if (newSOSDetailRecords.Count <= 0)
            {
                // tran is already in db
                return;
            }

            var transactionRecords = new SalesList();
            // The header goes first, and all records then share the version computed above.
            transactionRecords.AddSalesRecord(newSOSHeader);
            transactionRecords.AddRange(newSOSDetailRecords);

            // update tran version for all items at once
            foreach (Sales item in transactionRecords)
            {
                item.TransactionVersion = transactionVersion;
            }

            // submit them - similar operations like transactions
            Submit(transactionRecords);
        }

        /// <summary>
        /// Clears only the optional times and terminal ids. The required fields are always
        /// overwritten by Fill.
        /// </summary>
        public static void Reset()
        {
            StartTimeSegment = null;
            StartTime = null;
            StartRegisterNumber = null;
            StoreTime = null;
            StoreRegisterNumber = null;
            RecallTime = null;
            RecallRegisterNumber = null;
            BumpTime = null;
            BumpRegisterNumber = null;
            PayTime = null;
            PayRegisterNumber = null;
            HoldTime = null;
            HoldRegisterNumber = null;
        }

        /// <summary>
        /// Inserts all records in one SQL transaction. On any exception it reports through
        /// POSHelper.OnError, rolls back, and throws MxException from the finally block. In SOSXML
        /// that exception ends processing of the remaining entries.
        /// </summary>
        private static void Submit(SalesList transactionRecords)
        {
            var isCommit = true;

            var trans = (System.Data.SqlClient.SqlTransaction)null;
            if (transactionRecords != null && transactionRecords.Count > 0)
            {
                try
                {
                    // begin db transaction
                    trans = DataHelper.BeginTransaction();
                    SalesMainService.InsertSalesMain(transactionRecords, trans);
                }
                catch (Exception ex)
                {
                    POSHelper.OnError(transactionRecords.EntityID, @"Transaction Process Error",
                                        string.Format("Transaction {0} Process Error. Exception: {1}", transactionRecords.TransactionID, ex),
                                        string.Empty);
                    isCommit = false;
                }
                finally
                {
                    if (isCommit)
                    {
                        // commit and close db transaction
                        DataHelper.CommitTransaction(trans);
                    }
                    else
                    {
                        // rollback and close db transaction
                        DataHelper.RollbackTransaction(trans);
                        throw new RENVATEC.Utilities.MxException("Failed to submit SQL transaction. Critical error!");
                    }
                }

                // The configured delay applies only after a successful commit. The throw in
                // finally skips it on failure.
                System.Threading.Thread.Sleep(RadiantConfiguration.RadiantDBProcessDelay);
            }

            // Pumps the Windows message queue even when there was nothing to submit.
            Application.DoEvents();
        }
    }
}
